/*
 * Assembly-level attribute that names a tool window type for package registration. Several can be
 * applied to one assembly. Constructors only store the type, help topic, default flag and mode
 * restrictions. The registration tool calls Verify, which accepts only types inheriting the
 * framework ToolWindow class and logs an error otherwise. Register writes a ToolWindowElement
 * keyed by the type's short name and, when a help topic is given, a matching HelpTopicElement.
 * Unregister does nothing.
 */
using System;
using System.Reflection;

namespace ELDENIA.ADK.UI.Registration
{
    /// <summary>
    /// When applied to assembly the packages registration tool
    /// will analyze the referred tool window type and will register it
    /// together with its help topic, default flag and mode restrictions.
    /// All properties needs to be passed through constructors
    /// of the attribute itself.
    /// </summary>
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public class ToolWndIncludeAttribute : System.Attribute, IRegisterable
    {
        #region Instance Members

        /// <summary>
        /// Type of the tool window
        /// </summary>
        private Type m_ToolWindowType;

        /// <summary>
        /// Help topic for the window. When it is null or empty, Register writes no help topic
        /// element.
        /// </summary>
        private string m_HelpTopic;

        /// <summary>
        /// Marks whether tool window is default for the package or not
        /// </summary>
        private bool m_IsDefault;

        /// <summary>
        /// Mode restrictions. Register joins them with commas, so {"A","B"} becomes "A,B". A null
        /// or empty array is passed on as null.
        /// </summary>
        private string[] m_ModeRestrictions;
        #endregion

        #region Constructors

        public ToolWndIncludeAttribute(Type toolWindowType)
        {
            this.m_ToolWindowType = toolWindowType;
            this.m_HelpTopic = null;
            m_IsDefault = false;
            m_ModeRestrictions = null;
        }

        public ToolWndIncludeAttribute(Type toolWindowType, string helpTopic)
        {
            this.m_ToolWindowType = toolWindowType;
            this.m_HelpTopic = helpTopic;
            m_IsDefault = false;
            m_ModeRestrictions = null;
        }

        /// <summary>
        /// With only a type and a help topic, C# overload resolution picks the two-argument
        /// constructor above, not this params form, so restrictions stay null either way.
        /// </summary>
        public ToolWndIncludeAttribute(Type toolWindowType, string helpTopic, params string[] modeRestrictions)
        {
            this.m_ToolWindowType = toolWindowType;
            this.m_HelpTopic = helpTopic;
            m_IsDefault = false;
            m_ModeRestrictions = modeRestrictions;
        }

        public ToolWndIncludeAttribute(Type toolWindowType, string helpTopic, bool isDefaultPackageToolWindow)
		{
			this.m_ToolWindowType = toolWindowType;
			this.m_HelpTopic = helpTopic;
			this.m_IsDefault = isDefaultPackageToolWindow;
            m_ModeRestrictions = null;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="ToolWndIncludeAttribute"/> class.
		/// </summary>
		public ToolWndIncludeAttribute(Type toolWindowType, string helpTopic, bool isDefaultPackageToolWindow, params string[] modeRestrictions)
		{
            this.m_ToolWindowType = toolWindowType;
            this.m_HelpTopic = helpTopic;
            this.m_IsDefault = isDefaultPackageToolWindow;
            m_ModeRestrictions = modeRestrictions;
		}

        #endregion Constructors

        #region Public Methods

        public Type ToolWndType
        {
            get { return m_ToolWindowType; }
        }

        public string HelpTopic
        {
            get { return m_HelpTopic; }
        }

        public bool IsDefaultPackageToolWindow
        {
            get { return m_IsDefault; }
        }

        public string[] ModeRestrictions
        {
            get { return m_ModeRestrictions; }
        }

        #endregion Public Methods

        #region IRegisterable Members

        bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            // The base class is matched by its full name string, so the type is checked against
            // that exact name.
            if (ReflectionHelper.InheritsClass(m_ToolWindowType, "ELDENIA.ADK.UI.ToolWindows.ToolWindow"))
            {
                return true;
            }

            // The error is logged under the package ID and the file location of the assembly that
            // defines the window type.
            RegistrationHelper.LogErrorMessage(applicationPackageID, m_ToolWindowType.Assembly.Location, "Registration of package tool window include failed becaused referred type '" + m_ToolWindowType.FullName + "' isn't inheriting from framework tool window base class.");
            return false;
        }

        void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            // The ID is Type.Name, without the namespace, so window types with the same short name
            // in different namespaces produce the same ID.
            String sToolWindowID = m_ToolWindowType.Name;
            String sModeRestrictions = null;

            if (this.m_ModeRestrictions != null
                && this.m_ModeRestrictions.Length > 0)
            {
                sModeRestrictions = String.Join(",", this.m_ModeRestrictions);
            }

            // The string "True" from true.ToString() is passed as a fixed argument. The default
            // flag is passed as "True" only when m_IsDefault is set and otherwise as null, never
            // as "False". The remaining empty arguments are null.
            ELDENIA.ADK.UI.Registration.Elements.ToolWindowElement oTw = new ELDENIA.ADK.UI.Registration.Elements.ToolWindowElement(registry, applicationPackageID, sToolWindowID, null, null,
                null, null, null, true.ToString(), this.m_IsDefault? 
                m_IsDefault.ToString():null, sModeRestrictions, revision, null);

            // The help topic uses the ToolWindow context and the same ID as the element above,
            // which ties it to this window.
            if (!string.IsNullOrEmpty(this.m_HelpTopic))
            {
                ELDENIA.ADK.UI.Registration.Elements.HelpTopicElement oHelpTopic = new ELDENIA.ADK.UI.Registration.Elements.HelpTopicElement(ELDENIA.ADK.UI.Registration.HelpTopicContextType.ToolWindow, sToolWindowID, this.m_HelpTopic, registry);
            }
        }

        /// <summary>
        /// Empty: unregistering through this attribute removes no registry entries.
        /// </summary>
        void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
        }

        #endregion
    }
}
