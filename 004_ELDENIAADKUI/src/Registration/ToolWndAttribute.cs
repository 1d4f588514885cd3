using System;
using System.Reflection;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Registration.Elements;
using ELDENIA.ADK.UI.Dialogs;
using ELDENIA.ADK.UI.MenuItems;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.ADK.UI;

namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// ToolWndAttribute class designates that class is tool window.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class)]
	public class ToolWndAttribute : Attribute, IRegisterable
	{
		///<summary>
		/// Base class of tool window classes.
		///</summary>
		public const string TOOLWINDOW_BASE_CLASS = "ELDENIA.ADK.UI.ToolWindows.ToolWindow";

		/// <summary>
		/// Member variable that determines if the wound will be accessible by the user. Otherwise it will be invisible.
		/// </summary>
		private bool m_Accessibility;

		/// <summary>
		/// Member variable that determines if the wound is a default window for its data class.
		/// </summary>
		private bool m_IsDefault;

		/// <summary>
		/// Icon ID that is assigned to window tool identifier.
		/// </summary>
		private string m_IconID;
		
		/// <summary>
		/// When this is null or empty, Register writes no help topic element.
		/// </summary>
		private string m_HelpTopic;

		/// <summary>
		/// Shortcut that is assigned to Activate tool window command in windowo menu.
		/// </summary>
		private Shortcut m_Shortcut;

		/// <summary>
		/// Specifies edit modes which this tool window is valid for.
		/// </summary>
		private string[] m_ModeRestrictions;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="iconID">Icon ID</param>
		/// <param name="helpTopic">Help topic</param>
		/// <param name="accessibility">False value means the window can be only activated programmly. True means the window can be activated even by user via 'Windows' menu.</param>
		/// <param name="isDefault">To which asociation the window is a default window.</param>
		/// <param name="shortcut">Shortcut that is assigned to Activate tool window command in windowo menu.</param>
		/// <param name="modeRestrictions">List of edit modes this tool window is valid for</param>
		public ToolWndAttribute(string iconID, string helpTopic, bool accessibility, bool isDefault, Shortcut shortcut, params string[] modeRestrictions)
		{
			// With the params overloads, a call giving no mode strings passes an empty array, not
			// null. Register treats both the same way.
			m_IconID = iconID;
			m_HelpTopic = helpTopic;
			m_Accessibility = accessibility;
			m_IsDefault = isDefault;
			m_Shortcut = shortcut;
			m_ModeRestrictions = modeRestrictions;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="iconID">Icon ID</param>
		/// <param name="helpTopic">Help topic</param>
		/// <param name="accessibility">False value means the window can be only activated programmly. True means the window can be activated even by user via 'Windows' menu.</param>
		/// <param name="shortcut">Shortcut that is assigned to Activate tool window command in windowo menu.</param>
		/// <param name="modeRestrictions">List of edit modes this tool window is valid for</param>
		public ToolWndAttribute(string iconID, string helpTopic, bool accessibility, Shortcut shortcut, params string[] modeRestrictions)
		{
			m_IconID = iconID;
			m_HelpTopic = helpTopic;
			m_Accessibility = accessibility;
			m_IsDefault = false;
			m_Shortcut = shortcut;
			m_ModeRestrictions = modeRestrictions;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="iconID">Icon ID</param>
		/// <param name="helpTopic">Help topic</param>
		/// <param name="accessibility">False value means the window can be only activated programmly. True means the window can be activated even by user via 'Windows' menu.</param>
		/// <param name="isDefault">To which asociation the window is a default window.</param>
		/// <param name="shortcut">Shortcut that is assigned to Activate tool window command in windowo menu.</param>
		public ToolWndAttribute(string iconID, string helpTopic, bool accessibility, bool isDefault, Shortcut shortcut)
		{
			m_IconID = iconID;
			m_HelpTopic = helpTopic;
			m_Accessibility = accessibility;
			m_IsDefault = isDefault;
			m_Shortcut = shortcut;
			m_ModeRestrictions = null;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="iconID">Icon ID</param>
		/// <param name="helpTopic">Help topic</param>
		/// <param name="accessibility">False value means the window can be only activated programmly. True means the window can be activated even by user via 'Windows' menu.</param>
		/// <param name="shortcut">Shortcut that is assigned to Activate tool window command in windowo menu.</param>
		public ToolWndAttribute(string iconID, string helpTopic, bool accessibility, Shortcut shortcut)
		{
			m_IconID = iconID;
			m_HelpTopic = helpTopic;
			m_Accessibility = accessibility;
			m_IsDefault = false;
			m_Shortcut = shortcut;
			m_ModeRestrictions = null;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="iconID">Icon ID</param>
		/// <param name="accessibility">False value means the window can be only activated programmly. True means the window can be activated even by user via 'Windows' menu.</param>
		/// <param name="shortcut">Shortcut that is assigned to Activate tool window command in windowo menu.</param>
		public ToolWndAttribute(string iconID, bool accessibility, Shortcut shortcut)
		{
			m_IconID = iconID;
			m_HelpTopic = null;
			m_Accessibility = accessibility;
			m_IsDefault = false;
			m_Shortcut = shortcut;
			m_ModeRestrictions = null;
		}


		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="iconID">Icon ID</param>
		/// <param name="helpTopic">Help topic</param>
		/// <param name="accessibility">False value means the window can be only activated programmly. True means the window can be activated even by user via 'Windows' menu.</param>
		/// <param name="isDefault">To which asociation the window is a default window.</param>
		/// <param name="modeRestrictions">List of edit modes this tool window is valid for</param>
		public ToolWndAttribute(string iconID, string helpTopic, bool accessibility, bool isDefault, params string[] modeRestrictions)
		{
			m_IconID = iconID;
			m_HelpTopic = helpTopic;
			m_Accessibility = accessibility;
			m_IsDefault = isDefault;
			m_Shortcut = Shortcut.None;
			m_ModeRestrictions = modeRestrictions;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="iconID">Icon ID</param>
		/// <param name="helpTopic">Help topic</param>
		/// <param name="accessibility">False value means the window can be only activated programmly. True means the window can be activated even by user via 'Windows' menu.</param>
		/// <param name="modeRestrictions">List of edit modes this tool window is valid for</param>
		public ToolWndAttribute(string iconID, string helpTopic, bool accessibility, params string[] modeRestrictions)
		{
			m_IconID = iconID;
			m_HelpTopic = helpTopic;
			m_Accessibility = accessibility;
			m_IsDefault = false;
			m_Shortcut = Shortcut.None;
			m_ModeRestrictions = modeRestrictions;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="iconID">Icon ID</param>
		/// <param name="helpTopic">Help topic</param>
		/// <param name="accessibility">False value means the window can be only activated programmly. True means the window can be activated even by user via 'Windows' menu.</param>
		/// <param name="isDefault">To which asociation the window is a default window.</param>
		public ToolWndAttribute(string iconID, string helpTopic, bool accessibility, bool isDefault)
		{
			m_IconID = iconID;
			m_HelpTopic = helpTopic;
			m_Accessibility = accessibility;
			m_IsDefault = isDefault;
			m_Shortcut = Shortcut.None;
			m_ModeRestrictions = null;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="iconID">Icon ID</param>
		/// <param name="helpTopic">Help topic</param>
		/// <param name="accessibility">False value means the window can be only activated programmly. True means the window can be activated even by user via 'Windows' menu.</param>
		public ToolWndAttribute(string iconID, string helpTopic, bool accessibility)
		{
			m_IconID = iconID;
			m_HelpTopic = helpTopic;
			m_Accessibility = accessibility;
			m_IsDefault = false;
			m_Shortcut = Shortcut.None;
			m_ModeRestrictions = null;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="iconID">Icon ID</param>
		/// <param name="helpTopic">Help topic</param>
		/// <param name="modeRestrictions">List of edit modes this tool window is valid for</param>
		public ToolWndAttribute(string iconID, string helpTopic, params string[] modeRestrictions)
		{
			m_IconID = iconID;
			m_HelpTopic = helpTopic;
			m_Accessibility = true;
			m_IsDefault = false;
			m_Shortcut = Shortcut.None;
			m_ModeRestrictions = modeRestrictions;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="iconID">Icon ID</param>
		/// <param name="helpTopic">Help topic</param>
		public ToolWndAttribute(string iconID, string helpTopic)
		{
			// Overloads that take no accessibility value default to user-accessible, with no
			// default flag and no shortcut.
			m_IconID = iconID;
			m_HelpTopic = helpTopic;
			m_Accessibility = true;
			m_IsDefault = false;
			m_Shortcut = Shortcut.None;
			m_ModeRestrictions = null;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="iconID">Icon ID</param>
		public ToolWndAttribute(string iconID)
		{
			m_IconID = iconID;
			m_HelpTopic = null;
			m_Accessibility = true;
			m_IsDefault = false;
			m_Shortcut = Shortcut.None;
			m_ModeRestrictions = null;
		}

		/// <summary>
		/// False value means the window can be only activated programmly. True means the window can
		/// be activated even by user via 'Windows' menu.
		/// </summary>
		public bool Accessibility
		{
			get
			{
				return m_Accessibility;
			}
		}

		/// <summary>
		/// True means that by default, the window should be placed in the package where the data class
		/// is being edited.
		/// </summary>
		public bool IsDefaultPackageToolWindow
		{
			get
			{
				return m_IsDefault;
			}
		}

		/// <summary>
		/// Icon ID that is assigned to window tool identifier.
		/// </summary>
		public string IconID
		{
			get
			{
				return m_IconID;
			}
		}

		/// <summary>
		/// Get Help topic.
		/// </summary>
		public string HelpTopic
		{
			get
			{
				return m_HelpTopic;
			}
		}

		/// <summary>
		/// Shortcut that is assigned to Activate tool window command in windowo menu.
		/// </summary>
		public Shortcut Shortcut
		{
			get
			{
				return m_Shortcut;
			}
		}

		/// <summary>
		/// Specifies edit modes which this tool window is valid for.
		/// </summary>
		public string[] ModeRestrictions
		{
			get
			{
				return m_ModeRestrictions;
			}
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
			// The cast holds because the attribute is restricted to classes, so the provider is
			// always a Type.
			Type t = (Type)customAttributeProvider;
			// The base class is checked by name, so the window class does not need a compile-time
			// reference to the tool window type.
			if (ReflectionHelper.InheritsClass(t, TOOLWINDOW_BASE_CLASS))
			{
				return true;
			}
			else
			{
				RegistrationHelper.LogErrorMessage(applicationPackageID, t.Assembly.Location,
					"Registration of " + t.FullName + " class failed because it doesn't inherit from " + TOOLWINDOW_BASE_CLASS + " base class.");
				return false;
			}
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
			Type t = (Type)customAttributeProvider;
			string assembly = RegistrationHelper.GetRelativeApplicationPath(t.Assembly.Location);
			string className = t.FullName;
			// The short class name serves as the instance id. Two windows with the same name in
			// different namespaces would share it.
			string instanceID = t.Name;
			bool isDevelopmentTool = false;

			string modeRestrictionsString = null;
			// Mode restrictions are stored comma-joined. "Edit","View" becomes "Edit,View", and an
			// empty list writes nothing.
			if (m_ModeRestrictions != null && m_ModeRestrictions.Length > 0)
				modeRestrictionsString = string.Join(",", m_ModeRestrictions);

			// Passing true makes a DebugAttribute on a base class also mark the window as a
			// development tool.
			object[] attributes = t.GetCustomAttributes(typeof(DebugAttribute), true);
			if (attributes.Length > 0)
			{
				isDevelopmentTool = true;
			}

			// The icon id is written as "" when absent, while the shortcut is written as null when
			// it is Shortcut.None (0). The default and development flags are written only when
			// true.
			new ToolWindowElement(registry, applicationPackageID, instanceID, assembly, className,
				m_Accessibility.ToString(), m_IconID == null ? "" : m_IconID, (int) m_Shortcut == 0 ? null : m_Shortcut.ToString(),
				null, m_IsDefault ? m_IsDefault.ToString() : null, modeRestrictionsString, revision,
				isDevelopmentTool ? isDevelopmentTool.ToString() : null);

			// A help topic is registered under the same instance id as the window.
			if (!String.IsNullOrEmpty(m_HelpTopic))
			{
				new HelpTopicElement(HelpTopicContextType.ToolWindow, instanceID, m_HelpTopic, registry);
			}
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
