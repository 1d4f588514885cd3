using System;
using System.Reflection;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Registration.Elements;
using ELDENIA.ADK.UI.MenuItems;

namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// ToolWindowMethodAttribute class designates that class is tool window menu item.
	/// </summary>
	[AttributeUsage(AttributeTargets.Method, AllowMultiple=true)]
	public class MenuItemToolWindowMethodAttribute : Attribute, IRegisterable
	{
		private const string ACTION_TYPE	= "ToolWindow";
		/// <summary>
		/// This must match the tool window base class name used by ToolWndAttribute.
		/// </summary>
		private const string BASE_CLASS		= "ELDENIA.ADK.UI.ToolWindows.ToolWindow";

		/// <summary>
		/// Full name of menu item. If '/' char doesn't start the string, it will be added as prefix of full name.
		/// </summary>
		private string m_FullName;
		
		/// <summary>
		/// Default label of tool windows. Value can be obtained with Replace method.
		/// </summary>
		private string m_DefaultLabel;

		/// <summary>
		/// Keyboard shortcut of menu item.
		/// </summary>
		private Shortcut m_Shortcut;

		/// <summary>
		/// Type of menu item merge in resulting menu.
		/// </summary>
		private MenuItemMergeType m_MergeType;

		/// <summary>
		/// Merge order.
		/// </summary>
		private int m_MergeOrder;

		/// <summary>
		/// Icon identificator for this menu command.
		/// </summary>
		private string m_IconID;

		/// <summary>
		/// Status bar text.
		/// </summary>
		private string m_StatusBarText;

		/// <summary>
		/// Enable state expression for the menu item.
		/// </summary>
		private string m_EnableState;

		/// <summary>
		/// Visibility state expression for the menu item.
		/// </summary>
		private string m_VisibilityState;

		/// <summary>
		/// Check state expression for the menu item.
		/// </summary>
		private string m_CheckState;
		
		/// <summary>
		/// Action parameter expression for the menu item.
		/// </summary>
		private string m_ActionParameter;

		/// <summary>
		/// Tool tip expression for the menu item.
		/// </summary>
		private string m_ToolTipExpression;


		/// <summary>
		/// Creates an instance of attribute.
		/// </summary>
		/// <param name="fullName">Full name of menu item. If '/' char doesn't start the string, it will be added as prefix of full name.</param>
		/// <param name="defaultLabel">Default label of tool windows. Value can be obtained with Replace method.</param>
		/// <param name="mergeOrder"> Merge order.</param>
		/// <param name="iconID">Icon identifier.</param>
		/// <param name="statusBarText">Status bar text.</param>
		/// <param name="shortcut">Keyboard shortcut of menu item.</param>
		public MenuItemToolWindowMethodAttribute(string fullName, string defaultLabel, int mergeOrder, string iconID,
			string statusBarText, Shortcut shortcut)
		{
			m_FullName = fullName;
			m_DefaultLabel = defaultLabel;
			// Undefined means no merge type is written to the registry.
			m_MergeType = MenuItemMergeType.Undefined;
			m_MergeOrder = mergeOrder;
			m_Shortcut = shortcut;
			m_IconID = iconID;
			m_StatusBarText = statusBarText;
			m_EnableState = null;
			m_VisibilityState = null;
			m_CheckState = null;
			m_ActionParameter = null;
			m_ToolTipExpression = null;
		}


		/// <summary>
		/// Creates an instance of attribute.
		/// </summary>
		/// <param name="fullName">Full name of menu item. If '/' char doesn't start the string, it will be added as prefix of full name.</param>
		/// <param name="defaultLabel">Default label of tool windows. Value can be obtained with Replace method.</param>
		/// <param name="mergeOrder"> Merge order.</param>
		/// <param name="iconID">Icon identifier.</param>
		/// <param name="statusBarText">Status bar text.</param>
		/// <param name="shortcut">Keyboard shortcut of menu item.</param>
		/// <param name="enableState">Enable state expression for the menu item.</param>
		/// <param name="visibilityState">Visibility state expression for the menu item.</param>
		/// <param name="checkState">Check state expression for the menu item.</param>
		public MenuItemToolWindowMethodAttribute(string fullName, string defaultLabel, int mergeOrder, string iconID,
			string statusBarText, Shortcut shortcut,
			string enableState, string visibilityState, string checkState)
		{
			m_FullName = fullName;
			m_DefaultLabel = defaultLabel;
			m_MergeType = MenuItemMergeType.Undefined;
			m_MergeOrder = mergeOrder;
			m_Shortcut = shortcut;
			m_IconID = iconID;
			m_StatusBarText = statusBarText;
			m_EnableState = enableState;
			m_VisibilityState = visibilityState;
			m_CheckState = checkState;
			m_ActionParameter = null;
			m_ToolTipExpression = null;
		}
		
		/// <summary>
		/// Creates an instance of attribute.
		/// </summary>
		/// <param name="fullName">Full name of menu item. If '/' char doesn't start the string, it will be added as prefix of full name.</param>
		/// <param name="defaultLabel">Default label of tool windows. Value can be obtained with Replace method.</param>
		/// <param name="mergeOrder"> Merge order.</param>
		/// <param name="iconID">Icon identifier.</param>
		/// <param name="statusBarText">Status bar text.</param>
		/// <param name="shortcut">Keyboard shortcut of menu item.</param>
		/// <param name="enableState">Enable state expression for the menu item.</param>
		/// <param name="visibilityState">Visibility state expression for the menu item.</param>
		/// <param name="checkState">Check state expression for the menu item.</param>
		/// <param name="mergeType">Type of menu item merge in resulting menu.</param>
		/// <param name="actionParameter">Action parameter expression for the menu item.</param>
		/// <param name="toolTipExpression">Tool tip expression for the menu item.</param>
		public MenuItemToolWindowMethodAttribute(string fullName, string defaultLabel, int mergeOrder, string iconID,
			string statusBarText, Shortcut shortcut,
			string enableState, string visibilityState, string checkState, 
			MenuItemMergeType mergeType, string actionParameter, string toolTipExpression)
		{
			m_FullName = fullName;
			m_DefaultLabel = defaultLabel;
			m_MergeType = mergeType;
			m_MergeOrder = mergeOrder;
			m_Shortcut = shortcut;
			m_IconID = iconID;
			m_StatusBarText = statusBarText;
			m_EnableState = enableState;
			m_VisibilityState = visibilityState;
			m_CheckState = checkState;
			m_ActionParameter = actionParameter;
			m_ToolTipExpression = toolTipExpression;
		}

		/// <summary>
		/// Fullname of menu item. If / char on front is missing, it will be added as prefix of full name.
		/// </summary>
		public string FullName
		{
			get { return m_FullName; }
		}
		/// <summary>
		/// Default label of tool windows. Value can be obtained with Replace method.
		/// </summary>
		public string DefaultLabel
		{
			get { return m_DefaultLabel; }
		}
		
		/// <summary>
		/// Type of the control merge in resulting menu.
		/// </summary>
		public MenuItemMergeType MergeType
		{
			get		{ return m_MergeType; }
		}


		/// <summary>
		/// Merge order.
		/// </summary>
		public int MergeOrder
		{
			get		{ return m_MergeOrder; }
		}

		/// <summary>
		/// Shortcut of the control.
		/// </summary>
		public Shortcut Shortcut
		{
			get		{ return m_Shortcut; }
		}


		/// <summary>
		/// Icon ID as string.
		/// </summary>
		public string IconID
		{
			get { return m_IconID; }
		}

		/// <summary>
		/// Status bar text.
		/// </summary>
		public string StatusBarText
		{
			get { return m_StatusBarText; }
		}
		
		/// <summary>
		/// Enable state expression for the menu item.
		/// </summary>
		public string EnableState
		{
			get { return m_EnableState; }
		}

		/// <summary>
		/// Visibility state expression for the menu item.
		/// </summary>
		public string VisibilityState
		{
			get { return m_VisibilityState; }
		}

		/// <summary>
		/// Check state expression for the menu item.
		/// </summary>
		public string CheckState
		{
			get { return m_CheckState; }
		}
		
		/// <summary>
		/// Tool tip expression.
		/// </summary>
		public string ToolTipExpression
		{
			get { return m_ToolTipExpression; }
		}

		#region IRegisterable Members

		/// <summary>
		/// Attribute verification method
		/// </summary>
		/// <param name="registry">Registry implementation.</param>
		/// <param name="applicationPackageID">Application package ID.</param>
		/// <param name="customAttributeProviderType">Type of member where attribute is hooked. This type should be validated with DynamicClassProviderType.</param>
		/// <param name="customAttributeProvider">Member to which attribute is attached to.</param>
		/// <returns>True if attribute is verified.</returns>
		bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			MethodInfo m = (MethodInfo)customAttributeProvider;

			//Check whether method has its own (!) class as a declaring class
			if (!ReflectionHelper.InheritsClass(m.DeclaringType, BASE_CLASS))
			{
				RegistrationHelper.LogErrorMessage(applicationPackageID, m.DeclaringType.Assembly.Location,
					"Registration of " + m.DeclaringType.FullName + "." + m.Name + " member failed because its declaring class doesn't inherit from " + BASE_CLASS + " base class.");
				return false;
			}

			string[] parsingErrors;
			// All four expressions are parsed before anything is registered. Any syntax error
			// rejects this menu item.
			if (!MainMenuElement.VerifyMenuItemExpressions(this.VisibilityState, this.EnableState, this.CheckState, this.ToolTipExpression, out parsingErrors))
			{
				// When no error details are returned, the message is logged without a list.
				if (parsingErrors != null)
				{
					RegistrationHelper.LogErrorMessage(applicationPackageID, m.DeclaringType.Assembly.Location,
						"Registration of " + m.DeclaringType.FullName + "." + m.Name + " member failed because of following syntax errors in menu item expression(s):",
						parsingErrors);
				}
				else
				{
					RegistrationHelper.LogErrorMessage(applicationPackageID, m.DeclaringType.Assembly.Location,
						"Registration of " + m.DeclaringType.FullName + "." + m.Name + " member failed because of following syntax errors in menu item expression(s):");
				}
				return false;
			}
			return true;
		}

		/// <summary>
		/// Attribute registration method
		/// </summary>
		/// <param name="registry">Registry implementation.</param>
		/// <param name="applicationPackageID">Application package ID.</param>
		/// <param name="revision">Registration revision.</param>
		/// <param name="customAttributeProviderType">Type of member where attribute is hooked. This type should be validated with DynamicClassProviderType.</param>
		/// <param name="customAttributeProvider">Member to which attribute is attached to.</param>
		void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{

			   
			MethodInfo m = (MethodInfo)customAttributeProvider;
			string method = m.Name;
			// The declaring class's short name links the menu item to the tool window instance id
			// that ToolWndAttribute writes.
			string instanceID = m.DeclaringType.Name;

			// The menu item always has action type "ToolWindow" and calls the method by name.
			// Undefined merge type and Shortcut.None are stored as null.
			new MainMenuItemElement(registry, applicationPackageID, m_FullName, m_DefaultLabel, 
				null,					/* default tool window */
				m_MergeType == MenuItemMergeType.Undefined ? null : m_MergeType.ToString(),
				m_MergeOrder.ToString(),
				m_Shortcut == Shortcut.None ? null : m_Shortcut.ToString(),
				m_IconID,
				m_StatusBarText,
				ACTION_TYPE, instanceID, method,
				m_EnableState, m_VisibilityState, m_CheckState, m_ActionParameter, m_ToolTipExpression);
		}

		/// <summary>
		/// Attribute unregistration method
		/// </summary>
		/// <param name="registry">Registry implementation.</param>
		/// <param name="applicationPackageID">Application package ID.</param>
		/// <param name="revision">Registration revision.</param>
		/// <param name="customAttributeProviderType">Type of member where attribute is hooked. This type should be validated with DynamicClassProviderType.</param>
		/// <param name="customAttributeProvider">Member to which attribute is attached to.</param>
		void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}

		#endregion
	}
}
