/*
 * Attribute on an assembly or a method that adds a main-menu item. The item's action calls a tool
 * window class and method that are named explicitly. Unlike the context-menu variant, the full
 * name is stored as given, and the item is written with a null type. Verify checks only that the
 * visibility, enable, check and tool-tip expressions parse, and it logs failures against the
 * owning assembly's location. Register writes a single main-menu entry, and Unregister does
 * nothing.
 */
using System;
using System.Reflection;
using System.Windows.Forms;

using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	[AttributeUsage( (AttributeTargets.Assembly | AttributeTargets.Method), AllowMultiple=true )]
	public class MenuItemToolWindowMethodProxyAttribute : System.Attribute, IRegisterable
	{
		/// <summary>
		/// Written as the action type of every item that this attribute registers.
		/// </summary>
		private const string ACTION_TYPE = "ToolWindow";

		/// <summary>
		/// Merge type stays Undefined, and the enable, visibility, check and tool-tip expressions
		/// stay null, so only the action parameter and the proxy names come from the caller.
		/// </summary>
		public MenuItemToolWindowMethodProxyAttribute(string fullName, 
											 string defaultLabel, 
											 int mergeOrder,
											 string iconID,
											 string statusBarText,
											 Shortcut shortcut,
											 string toolWindowProxy,
											 string methodProxy,
											 string actionParameter)
		{
			m_FullName			= fullName;
			m_DefaultLabel		= defaultLabel;
			m_MergeType			= MenuItemMergeType.Undefined;
			m_MergeOrder		= mergeOrder;
			m_Shortcut			= shortcut;
			m_IconID			= iconID;
			m_StatusBarText		= statusBarText;
			m_EnableState		= null;
			m_VisibilityState	= null;
			m_CheckState		= null;
			m_ActionParameter	= actionParameter;
			m_ProxyClass		= toolWindowProxy;
			m_ProxyMethod		= methodProxy;
			m_ToolTipExpression = null;
		}

		/// <summary>
		/// Full overload; the caller supplies the merge type and all the expressions.
		/// </summary>
		public MenuItemToolWindowMethodProxyAttribute(string fullName, 
											 string defaultLabel, 
											 int mergeOrder,
											 string iconID,
											 string statusBarText,
											 Shortcut shortcut,
											 string toolWindowProxy,
											 string methodProxy,
											 string actionParameter,
											 string enableState,
											 string visibilityState,
										     string checkState,
											 MenuItemMergeType mergeType,
											 string toolTipExpression)
		{
			m_FullName			= fullName;
			m_DefaultLabel		= defaultLabel;
			m_MergeType			= mergeType;
			m_MergeOrder		= mergeOrder;
			m_Shortcut			= shortcut;
			m_IconID			= iconID;
			m_StatusBarText		= statusBarText;
			m_EnableState		= enableState;
			m_VisibilityState	= visibilityState;
			m_CheckState		= checkState;
			m_ActionParameter	= actionParameter;
			m_ProxyClass		= toolWindowProxy;
			m_ProxyMethod		= methodProxy;
			m_ToolTipExpression = toolTipExpression;
		}
	
		#region Public Properties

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
		#endregion

		#region IRegisterable Member

		bool IRegisterable.Verify( Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			string[] invalidExpressions = null;
			
			if ( ELDENIA.ADK.UI.Registration.Elements.MainMenuElement.VerifyMenuItemExpressions( VisibilityState, EnableState, CheckState, ToolTipExpression, out invalidExpressions) == false )
			{
				// The location is needed only for the error log, and it stays null if the provider
				// is neither a method nor an assembly.
				string location = null;

				if (customAttributeProvider is MethodInfo)
				{
					location = ((MethodInfo)customAttributeProvider).DeclaringType.Assembly.Location;
				}
				else if (customAttributeProvider is Assembly)
				{
					location = ((Assembly)customAttributeProvider).Location;
				}
				// The expression checker may report failure without listing the bad expressions,
				// so both forms of the message are covered.
				if (invalidExpressions != null)
				{
					RegistrationHelper.LogErrorMessage( applicationPackageID, location, 
														"Registration of " + FullName + " menu item failed because of following syntax errors in menu item expression(s):", 
														invalidExpressions	);
				}
				else
				{
					RegistrationHelper.LogErrorMessage( applicationPackageID, location, 
														"Registration of " + FullName + " menu item failed because of following syntax errors in menu item expression(s):");

				}

				return false;
			}

			return true;
		}

		void IRegisterable.Register( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			// Shortcut None and merge type Undefined are written as null. The type is null rather
			// than Virtual, and the class and method proxies are taken exactly as given.
			MainMenuItemElement menuItem = new MainMenuItemElement(registry, applicationPackageID, 
												m_FullName,													//FullName
												m_DefaultLabel,												//DefaultLabel
												null,														//Type
												m_MergeType != MenuItemMergeType.Undefined ? m_MergeType.ToString() : null,													//MergeType
												m_MergeOrder.ToString(),									//MergeOrder
												m_Shortcut != Shortcut.None ? m_Shortcut.ToString() : null,//Shortcut
												m_IconID,													//IconID
												m_StatusBarText,											//StatusBarText
												ACTION_TYPE,												//ActionType
												m_ProxyClass,												//ActionClassProxy
												m_ProxyMethod,												//ActionMethodProxy
												m_EnableState,												//EnableState
												m_VisibilityState,											//VisibilityState
												m_CheckState,												//CheckState
												m_ActionParameter,											//ActionParameter
												m_ToolTipExpression											//ToolTipExpression
												);
		}

		void IRegisterable.Unregister( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}

		#endregion

		#region Data Members

		private string		m_FullName;
		private string		m_DefaultLabel;
		private Shortcut	m_Shortcut;
		private MenuItemMergeType m_MergeType;
		private int			m_MergeOrder;
		private string		m_IconID;
		private string		m_StatusBarText;
		private string		m_EnableState;
		private string		m_VisibilityState;
		private string		m_CheckState;
		private string		m_ActionParameter;
		/// <summary>
		/// The tool window class name given by the caller; it is used as the action class proxy and
		/// is not checked against any type.
		/// </summary>
		private string		m_ProxyClass;
		private string		m_ProxyMethod;
		private string		m_ToolTipExpression;

		#endregion
	}
}
