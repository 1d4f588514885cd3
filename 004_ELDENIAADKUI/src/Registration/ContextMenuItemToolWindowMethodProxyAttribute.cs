using System;
using System.Reflection;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI.Registration {
    /// <summary>
    /// Specifies a method proxy that functions as a toolwindow method to be called by the context menu item where the ToolWindow must be registered outside the package and return type is void.
    /// </summary>
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple=true)]
    public class ContextMenuItemToolWindowMethodProxyAttribute: System.Attribute, IRegisterable {
        /// <summary>
        /// Attribute constructor.
        /// </summary>
        /// <param name="fullName">Full name of menu item.</param>
        /// <param name="defaultLabel">Default label.</param>
        /// <param name="mergeOrder">Merge order.</param>
        /// <param name="iconID">Resource identifier of icon.</param>
        /// <param name="statusBarText">Text in the status bar.</param>
        /// <param name="toolWindowProxy">Type of ToolWindow that implement evaluating method proxy</param>
        /// <param name="methodProxy">Name of method proxy class.</param>
        /// <param name="dataClasses">List of fully qualified data class names.</param>
        public ContextMenuItemToolWindowMethodProxyAttribute(string fullName, string defaultLabel,
            int mergeOrder, string iconID, string statusBarText, string toolWindowProxy,
            string methodProxy, string actionParameter,  params string[] dataClasses) {
            // The virtual prefix puts every item from this attribute under one shared root, so
            // "Edit/Open" is registered as "#virtual#/Edit/Open".
            m_FullName = FULLNAME_PREFIX_VIRTUAL + "/" + fullName;
            m_DefaultLabel = defaultLabel;
            // Undefined merge type and Shortcut.None are written to the registry as absent
            // attributes, not as their names.
            m_MergeType = MenuItemMergeType.Undefined;
            m_MergeOrder = mergeOrder;
            m_Shortcut = Shortcut.None;
            m_IconID = iconID;
            m_StatusBarText = statusBarText;
            // Null state expressions are skipped by expression verification and omitted from the
            // menu item node.
            m_EnableState = null;
            m_VisibilityState = null;
            m_CheckState = null;
            m_ActionParameter = actionParameter;
            m_ProxyClass = toolWindowProxy;
            m_ProxyMethod = methodProxy;
            m_DataClasses = dataClasses;
            // With no tooltip expression, only the visibility, enable and check expressions are
            // syntax-checked during verification.
            m_ToolTipExpression = null;
            // IsDefault is always false here, so context menu item nodes never get an isDefault
            // attribute from this attribute.
            m_IsDefault = false;
        }

        /// <summary>
        /// Attribute constructor.
        /// </summary>
        /// <param name="fullName">Full name of menu item.</param>
        /// <param name="defaultLabel">Default label.</param>
        /// <param name="mergeOrder">Merge order.</param>
        /// <param name="iconID">Resource identifier of icon.</param>
        /// <param name="statusBarText">Text in the status bar.</param>
        /// <param name="toolWindowProxy">Type of ToolWindow that implement evaluating method proxy</param>
        /// <param name="methodProxy">Name of method proxy class.</param>
        /// <param name="enableState">Enable state proxy.</param>
        /// <param name="visibilityState">Visibility state proxy.</param>
        /// <param name="checkState">Check state proxy.</param>
        /// <param name="dataClasses">List of fully qualified data class names.</param>
        public ContextMenuItemToolWindowMethodProxyAttribute(string fullName, string defaultLabel,
            int mergeOrder, string iconID, string statusBarText, string toolWindowProxy, string methodProxy, string actionParameter,
            string enableState, string visibilityState, string checkState, params string[] dataClasses) {
            // Same registration as the shorter constructor, but with enable, visibility and check
            // state proxies that Verify checks for syntax.
            m_FullName = FULLNAME_PREFIX_VIRTUAL + "/" + fullName;
            m_DefaultLabel = defaultLabel;
            m_MergeType = MenuItemMergeType.Undefined;
            m_MergeOrder = mergeOrder;
            m_Shortcut = Shortcut.None;
            m_IconID = iconID;
            m_StatusBarText = statusBarText;
            m_EnableState = enableState;
            m_VisibilityState = visibilityState;
            m_CheckState = checkState;
            m_ActionParameter = actionParameter;
            m_ProxyClass = toolWindowProxy;
            m_ProxyMethod = methodProxy;
            m_DataClasses = dataClasses;
            m_ToolTipExpression = null;
            m_IsDefault = false;
        }

        /// <summary>
        /// Attribute constructor.
        /// </summary>
        /// <param name="fullName">Full name of menu item.</param>
        /// <param name="defaultLabel">Default label.</param>
        /// <param name="mergeOrder">Merge order.</param>
        /// <param name="iconID">Resource identifier of icon.</param>
        /// <param name="statusBarText">Text in the status bar.</param>
        /// <param name="shortcut">Keyboard shortcut.</param>
        /// <param name="toolWindowProxy">Type of ToolWindow that implement evaluating method proxy</param>
        /// <param name="methodProxy">Name of method proxy class.</param>
        /// <param name="enableState">Enable state proxy.</param>
        /// <param name="visibilityState">Visibility state proxy.</param>
        /// <param name="checkState">Check state proxy.</param>
        /// <param name="mergeType">Custom or native menu items merge type.</param>
        /// <param name="toolTipExpression">Expression of tooltip</param>
        /// <param name="defaultActionparams">Parameters must be delivered in shortcut actions</param>
        /// <param name="dataClasses">List of fully qualified data class names.</param>
        public ContextMenuItemToolWindowMethodProxyAttribute(string fullName, string defaultLabel, int mergeOrder,
            string iconID, string statusBarText, Shortcut shortcut, string toolWindowProxy, string methodProxy, string actionParameter,
            string enableState, string visibilityState, string checkState, MenuItemMergeType mergeType, string toolTipExpression, bool defaultActionparams,
            string[] dataClasses) {
            // Unlike the other constructors, dataClasses is a plain array here, not params, so
            // callers must pass an explicit array.
            m_FullName = FULLNAME_PREFIX_VIRTUAL + "/" + fullName;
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
            m_ProxyClass = toolWindowProxy;
            m_ProxyMethod = methodProxy;
            m_DataClasses = dataClasses;
            m_ToolTipExpression = toolTipExpression;
            m_IsDefault = false;
        }

        /// <summary>
        /// Full name of menu item.
        /// </summary>
        public string FullName {
            get {
                return m_FullName;
            }
        }

        /// <summary>
        /// Default label.
        /// </summary>
        public string DefaultLabel {
            get {
                return m_DefaultLabel;
            }
        }

        /// <summary>
        /// Custom or native menu items merge type.
        /// </summary>
        public MenuItemMergeType MergeType {
            get {
                return m_MergeType;
            }
        }

        /// <summary>
        /// Merge order.
        /// </summary>
        public int MergeOrder {
            get {
                return m_MergeOrder;
            }
        }

        /// <summary>
        /// Keyboard shortcut.
        /// </summary>
        public Shortcut Shortcut {
            get {
                return m_Shortcut;
            }
        }

        /// <summary>
        /// Resource identifier of icon.
        /// </summary>
        public string IconID {
            get {
                return m_IconID;
            }
        }

        /// <summary>
        /// Text in the status bar.
        /// </summary>
        public string StatusBarText {
            get {
                return m_StatusBarText;
            }
        }

        /// <summary>
        /// Enable state proxy.
        /// </summary>
        public string EnableState {
            get {
                return m_EnableState;
            }
        }

        /// <summary>
        /// Visibility state proxy.
        /// </summary>
        public string VisibilityState {
            get {
                return m_VisibilityState;
            }
        }

        /// <summary>
        /// Check state proxy.
        /// </summary>
        public string CheckState {
            get {
                return m_CheckState;
            }
        }

        /// <summary>
        /// Expression of tooltip.
        /// </summary>
        public string ToolTipExpression {
            get {
                return m_ToolTipExpression;
            }
        }

        /// <summary>
        /// List of fully qualified data class names.
        /// </summary>
        public string[] DataClasses {
            get {
                return m_DataClasses;
            }
        }

        /// <summary>
        /// Denotes whether it is default
        /// </summary>
        /// <remarks>
        /// Context menu item attributes don't support this property. Package.xml file determines default state
        /// </remarks>
        public bool IsDefault {
            get {
                return m_IsDefault;
            }
        }
        #region IRegisterable Members
        /// <summary>
        /// Registration fails when any non-empty expression has a syntax error; the message is
        /// logged against the assembly that carries the attribute.
        /// </summary>
        bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider) {
            string[] expressionErrors = null;
            if (!Elements.MainMenuElement.VerifyMenuItemExpressions(VisibilityState, EnableState, CheckState, ToolTipExpression,
                out expressionErrors)) {
                // Location stays null when the provider is neither a method nor an assembly, and
                // the error is then logged without a file.
                string location = null;
                if (customAttributeProvider is MethodInfo)
                    location = ((MethodInfo)customAttributeProvider).DeclaringType.Assembly.Location;
                else if (customAttributeProvider is Assembly)
                    location = ((Assembly)customAttributeProvider).Location;
                // VerifyMenuItemExpressions returns null errors only when it succeeds, so the
                // empty-array branch is only defensive.
                if (expressionErrors != null)
                    RegistrationHelper.LogErrorMessage(applicationPackageID, location, "Registration of " + FullName + " member failed because of following syntax errors in menu item expression(s):",
                        expressionErrors);
                else
                    RegistrationHelper.LogErrorMessage(applicationPackageID, location, "Registration of " + FullName + " member failed because of following syntax errors in menu item expression(s):",
                        new string[0]);
                return false;
            }
            return true;
        }
        void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider) {
            // The shared virtual root is registered before the item, at merge order -9999 so that
            // it sorts ahead of ordinary items; repeating this for every attribute finds the
            // existing node by id instead of adding a duplicate.
            new Elements.MainMenuItemElement(registry, applicationPackageID, FULLNAME_PREFIX_VIRTUAL, FULLNAME_PREFIX_VIRTUAL, MenuItemType.Virtual.ToString(), null, "-9999",
                null, null, null, null, null, null, null, false.ToString(), null, null, null);
            // The item node records the tool window type and method as its action class and
            // member, under action type "ToolWindow".
            new Elements.MainMenuItemElement(registry, applicationPackageID, m_FullName, m_DefaultLabel,
                MenuItemType.Virtual.ToString(),
                m_MergeType != MenuItemMergeType.Undefined ? m_MergeType.ToString() : null,
                m_MergeOrder.ToString(),
                m_Shortcut != Shortcut.None ? m_Shortcut.ToString() : null, 
                m_IconID, m_StatusBarText, ACTION_TYPE, m_ProxyClass, m_ProxyMethod, m_EnableState,
                m_VisibilityState, m_CheckState, m_ActionParameter, m_ToolTipExpression);
            // One context menu entry is made per data class, each pointing at the same virtual
            // item; an empty list registers the menu item only.
            foreach (string dataClass in m_DataClasses) {
                new Elements.ContextMenuItemElement(registry, applicationPackageID, dataClass, m_FullName,
                    m_MergeOrder.ToString(), null, null, m_IsDefault ? m_IsDefault.ToString() : null,
                    revision.ToString());
            }
        }
        /// <summary>
        /// Unregistering is a no-op, so entries made by Register stay in the registry.
        /// </summary>
        void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider) {
        }
        #endregion

        #region Constants

        // Main menu item attributes
        private const string ACTION_TYPE = "ToolWindow";
        private const string BASE_CLASS = "ELDENIA.ADK.UI.ToolWindows.ToolWindow";        

        // Context menu item attributes
        private const string FULLNAME_PREFIX_VIRTUAL = "#virtual#";

        #endregion

        #region Variables
        private string m_FullName;
        private string m_DefaultLabel;
        private Shortcut m_Shortcut;
        private MenuItemMergeType m_MergeType;
        private int m_MergeOrder;
        private string m_IconID;
        private string m_StatusBarText;
        private string m_EnableState;
        private string m_VisibilityState;
        private string m_CheckState;
        private string m_ActionParameter;
        private string m_ProxyClass;
        private string m_ProxyMethod;
        private string[] m_DataClasses;
        private string m_ToolTipExpression;
        private bool m_IsDefault;
        #endregion
    }
}
