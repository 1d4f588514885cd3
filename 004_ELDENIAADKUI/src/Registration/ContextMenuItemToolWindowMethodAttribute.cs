/*
 * Attribute placed on tool-window methods to put them into context menus. Every full name is
 * stored with the "#virtual#/" prefix. Verify demands that the declaring class derives from the
 * tool-window base class and that the menu expressions parse; otherwise it logs an error and
 * refuses. Register then writes three kinds of entries. The first is a hidden virtual folder item.
 * The second is a virtual main-menu item whose action is the declaring class's short name plus the
 * method name. The third is one context-menu entry per data class, each pointing at that main-menu
 * item by its full name.
 */
using System;
using System.Reflection;
using System.Windows.Forms;

using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// Defines method that will be added to browser context menu.
	/// </summary>
	/// <remarks>
	/// This class, by itself, doesn't defines action proxy thus it can be for method action only.
	/// </remarks>
	[AttributeUsage( AttributeTargets.Method, AllowMultiple=true )]
	public class ContextMenuItemToolWindowMethodAttribute : System.Attribute, IRegisterable
	{
		#region Public Construction and Destruction

		/// <summary>
		/// Merge type stays Undefined and shortcut stays None, and both are written as null at
		/// registration; the enable, visibility and check expressions are null.
		/// </summary>
		public ContextMenuItemToolWindowMethodAttribute(string fullName, 
											 string defaultLabel, 
											 int mergeOrder,
											 string iconID,
											 string statusBarText,
											 params string[] dataClasses)
		{
			// For example, "Edit/Copy" is stored as "#virtual#/Edit/Copy".
			m_FullName				= FULLNAME_PREFIX_VIRTUAL + @"/" + fullName;
			m_DefaultLabel			= defaultLabel;
			m_MergeType				= MenuItemMergeType.Undefined;
			m_MergeOrder			= mergeOrder;
			m_Shortcut				= Shortcut.None;
			m_IconID				= iconID;
			m_StatusBarText			= statusBarText;
			m_EnableState			= null;
			m_VisibilityState		= null;
			m_CheckState			= null;
			m_ActionParameter		= null;
			m_DataClasses			= dataClasses;
			m_ToolTipExpression = null;
			m_IsDefault			= false;
		}
		
		/// <summary>
		/// Like the shorter overload, but with enable, visibility and check expressions, which
		/// Verify parses before registration.
		/// </summary>
		public ContextMenuItemToolWindowMethodAttribute(string fullName, 
											 string defaultLabel, 
											 int mergeOrder,
											 string iconID,
											 string statusBarText,
											 string enableState,
										     string visibilityState,
										     string checkState,
											 params string[] dataClasses)
		{
			m_FullName				= FULLNAME_PREFIX_VIRTUAL + @"/" + fullName;
			m_DefaultLabel			= defaultLabel;
			m_MergeType				= MenuItemMergeType.Undefined;
			m_MergeOrder			= mergeOrder;
			m_Shortcut				= Shortcut.None;
			m_IconID				= iconID;
			m_StatusBarText			= statusBarText;
			m_EnableState			= enableState;
			m_VisibilityState		= visibilityState;
			m_CheckState			= checkState;
			m_ActionParameter		= null;
			m_DataClasses			= dataClasses;
			m_ToolTipExpression = null;
			m_IsDefault			= false;
		}

		/// <summary>
		/// Here the data classes are a plain array rather than params, so callers must pass the
		/// array explicitly.
		/// </summary>
		public ContextMenuItemToolWindowMethodAttribute(string fullName, 
											 string defaultLabel, 
											 int mergeOrder,
											 string iconID,
											 string statusBarText,
											 Shortcut shortcut,
											 string enableState,
										     string visibilityState,
										     string checkState,
											 MenuItemMergeType mergeType,
											 string actionParameter,
											 string toolTipExpression,
											 bool defaultActionparams,
											 string [] dataClasses)
		{
			m_FullName				= FULLNAME_PREFIX_VIRTUAL + @"/" + fullName;
			m_DefaultLabel			= defaultLabel;
			m_MergeType				= mergeType;
			m_MergeOrder			= mergeOrder;
			m_Shortcut				= shortcut;
			m_IconID				= iconID;
			m_StatusBarText			= statusBarText;
			m_EnableState			= enableState;
			m_VisibilityState		= visibilityState;
			m_CheckState			= checkState;
			m_ActionParameter		= actionParameter;
			m_DataClasses			= dataClasses;
			m_ToolTipExpression		= toolTipExpression;
			m_IsDefault				= false;
		}

		#endregion

		#region Public Properties
		
		/// <summary>
		/// Returns the prefixed name, not the one given to the constructor.
		/// </summary>
		public string FullName
		{
			get { return m_FullName; }
		}

		public string DefaultLabel
		{
			get { return m_DefaultLabel; }
		}

		public MenuItemMergeType MergeType
		{
			get { return m_MergeType; }
		}

		public int MergeOrder
		{
			get { return m_MergeOrder; }
		}

		public Shortcut Shortcut
		{
			get { return m_Shortcut; }
		}
		
		public string IconID
		{
			get { return m_IconID; }
		}

		public string StatusBarText
		{
			get { return m_StatusBarText; }
		}

		public string EnableState
		{
			get { return m_EnableState; }
		}

		public string VisibilityState
		{
			get { return m_VisibilityState; }
		}

		public string CheckState
		{
			get { return m_CheckState; }
		}
		
		public string ToolTipExpression
		{
			get { return m_ToolTipExpression; }
		}

		public string[] DataClasses
		{
			get { return m_DataClasses; }
		}

		public bool IsDefault
		{
			get { return m_IsDefault; }
		}

		#endregion

		#region IRegisterable Member

		bool IRegisterable.Verify( Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			// The cast assumes the attribute sits on a method, which its AttributeUsage enforces.
			MethodInfo mi = (MethodInfo)customAttributeProvider;
			
			// Inheritance is checked by the base class's full name string, not by type reference.
			if (ReflectionHelper.InheritsClass(mi.DeclaringType, BASE_CLASS )  == false )
			{
				RegistrationHelper.LogErrorMessage( applicationPackageID, mi.DeclaringType.Assembly.Location, "Registration of " + mi.DeclaringType.FullName + "." + mi.Name + " member failed because its declaring class doesn't inherit from " + BASE_CLASS + " base class.");
				return false;
			}

			string[] invalidExpressions = null;
			// All four expressions are checked together; a failure may come back without a list of
			// the bad expressions, so both cases are logged.
			if (ELDENIA.ADK.UI.Registration.Elements.MainMenuElement.VerifyMenuItemExpressions( VisibilityState, EnableState, CheckState, ToolTipExpression, out invalidExpressions) == false )
			{
				if (invalidExpressions != null)
				{
					RegistrationHelper.LogErrorMessage( applicationPackageID, mi.DeclaringType.Assembly.Location, 
														"Registration of " + mi.DeclaringType.FullName + "."  + mi.Name + " member failed because of following syntax errors in menu item expression(s):", 
														invalidExpressions);
				}
				else
				{
					RegistrationHelper.LogErrorMessage( applicationPackageID, mi.DeclaringType.Assembly.Location, 
												"Registration of " + mi.DeclaringType.FullName + "."  + mi.Name + " member failed because of following syntax errors in menu item expression(s):");

				}
				return false;
			}
			return true;
		}

		void IRegisterable.Register( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			MethodInfo mi = (MethodInfo)customAttributeProvider;

			const string actionType		= "ToolWindow";
			string toolWindowProxy		= mi.DeclaringType.Name;
			// Together with toolWindowProxy, which is the declaring class's short name without its
			// namespace, this becomes the action target of the main-menu item below. Both
			// main-menu items are written again on every Register call.
			string methodProxy			= mi.Name;

			//create a dummy folder item in the main menu element
			//since the context menu element restricts us to items in the main menu table
			MainMenuItemElement folderItem = new MainMenuItemElement(registry, applicationPackageID,
																		FULLNAME_PREFIX_VIRTUAL,						//FullName
																		FULLNAME_PREFIX_VIRTUAL,						//DefaultLabel
																		MenuItemType.Virtual.ToString(),					//Type
																		null,										//MergeType
																		"-9999",									//MergeOrder
																		null,										//Shortcut
																		null,										//IconID
																		null,										//StatusBarText
																		null,										//ActionType
																		null,										//ActionClassProxy
																		null,										//ActionMethodProxy
																		null,										//EnableState
																		false.ToString( ),							//VisibilityState
																		null,										//CheckState
																		null,										//ActionParameter
																		null										//ToolTipExpression
																	);
			//create the context menu item element that will be displayed in the context menu
			MainMenuItemElement menuItem = new MainMenuItemElement(registry, applicationPackageID,
																		m_FullName,									//FullName
																		m_DefaultLabel,								//DefaultLabel
																		MenuItemType.Virtual.ToString(),					//Type
																		m_MergeType != MenuItemMergeType.Undefined ? m_MergeType.ToString() : null,	//MergeType
																		m_MergeOrder.ToString(),					//MergeOrder
																		m_Shortcut != Shortcut.None ? m_Shortcut.ToString() : null,//Shortcut
																		m_IconID,									//IconID
																		m_StatusBarText,							//StatusBarText
																		actionType,									//ActionType
																		toolWindowProxy,							//ActionClassProxy
																		methodProxy,								//ActionMethodProxy
																		m_EnableState,								//EnableState
																		m_VisibilityState,							//VisibilityState
																		m_CheckState,								//CheckState
																		m_ActionParameter,							//ActionParameter
																		m_ToolTipExpression							//ToolTipExpression
																	);
			// Each context-menu entry refers to the main-menu item by m_FullName, so it depends on
			// that item being registered just above. A false m_IsDefault is written as null rather
			// than "False".
			foreach (string dataClass in m_DataClasses)
			{
				ContextMenuItemElement contextMenuItem = new ContextMenuItemElement(registry, applicationPackageID,
																					dataClass,						//DataClass
																					m_FullName,						//MainMenuItemFullName
																					m_MergeOrder.ToString(),		//MergeOrder
																					null,								//Type
																					null,
																					m_IsDefault ? m_IsDefault.ToString() : null,	//IsDefault
																					revision.ToString());				//Revision
			}
		}

		void IRegisterable.Unregister( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}

		#endregion

		#region Data Members

		private const string ACTION_TYPE = "ToolWindow";

		/// <summary>
		/// Compared as a full type name string in Verify.
		/// </summary>
		private const string BASE_CLASS = "ELDENIA.ADK.UI.ToolWindows.ToolWindow";
		
		/// <summary>
		/// This is also the full name and label of the dummy folder item that Register writes.
		/// </summary>
		private const string FULLNAME_PREFIX_VIRTUAL = "#virtual#";

		private string		m_FullName;
		private	string		m_DefaultLabel;
		private Shortcut	m_Shortcut;
		/// <summary>
		/// Undefined means that no merge type is written.
		/// </summary>
		private MenuItemMergeType m_MergeType;					
		private int			m_MergeOrder;
		private string		m_IconID;
		private string		m_StatusBarText;
		private string		m_EnableState;
		private string		m_VisibilityState;
		private string		m_CheckState;
		private string		m_ActionParameter;
		/// <summary>
		/// Each entry yields one context-menu entry for the same main-menu item.
		/// </summary>
		private string[]	m_DataClasses;
		private string		m_ToolTipExpression;
		private bool		m_IsDefault;
		#endregion

	}
}
