using System;

namespace ELDENIA.ADK.UI.Registration.Elements
{
    /// <summary>
    /// Wrapper for the menu item node.
    /// </summary>
	public class MainMenuItemElement : MainMenuElement
	{

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="oRegistry">The registry to work with.</param>
        /// <param name="sPackageID">Package ID.</param>
        /// <param name="sPath">Path of menu node.</param>
        public MainMenuItemElement(Registry oRegistry, String sPackageID, String sPath) : base(oRegistry, sPackageID) {
            m_NodeName = NODE_NAME;

            // A merge order of -1 means none: the item is appended and an existing node keeps its
            // attributes.
            m_MergeOrder = -1;
            MenuFullPath = sPath;
            
    		// Only the last path segment is the id; the parent path resolves the parent node.
    		string sXPath = "menuItem[@id='" + m_ID + "']";

            RestoreNode(oRegistry, sPackageID, sXPath);

            // Save the menu item
            m_Node.Attributes.AddAttribute("id", m_ID);
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="oRegistry">The registry to work with.</param>
        /// <param name="sPackageID">Package ID.</param>
        /// <param name="sPath">Path of menu node.</param>
        /// <param name="sMergeOrder">Merge order.</param>
        /// <param name="sItemType">Type of menu item.</param>
        public MainMenuItemElement(Registry oRegistry, String sPackageID, String sPath, String sMergeOrder, String sItemType) : base(oRegistry, sPackageID) {
            m_NodeName = NODE_NAME;
            
            // A non-numeric merge order throws FormatException and a null one becomes 0.
            m_MergeOrder = Convert.ToInt32(sMergeOrder);

            // Parse full path
            this.MenuFullPath = sPath;

            // Separators all share id "-1", so they are told apart by merge order as well.
            string sXPath = m_ID == SEPARATOR_ID ?
                "menuItem[@id='" + m_ID +
                "' and ./@mergeOrder='" + sMergeOrder + "']" : "menuItem[@id='" + m_ID + "']";

            RestoreNode(oRegistry, sPackageID, sXPath);

            m_Node.Attributes.AddAttribute("id", m_ID);
            m_Node.Attributes.AddAttribute("mergeOrder", m_MergeOrder.ToString());

            if (sItemType != null) {
                m_Node.Attributes.AddAttribute("itemType", sItemType);
            }
        }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="oRegistry">The registry to work with.</param>
        /// <param name="sPackageID">Package ID.</param>
        /// <param name="sPath">Path of menu node.</param>
        /// <param name="sDefaultLabel">Label used in menu item.</param>
        /// <param name="sItemType">Menu item type.</param>
        /// <param name="sMergeType">Custome or native menu item merge type.</param>
        /// <param name="sMergeOrder">Merge order.</param>
        /// <param name="sShortcut">Keyboard shortcut.</param>
        /// <param name="sIconID">Resource identifier of menu icon.</param>
        /// <param name="sStatusBarText">Text in the status bar.</param>
        /// <param name="sActionType">Type of action type.</param>
        /// <param name="sActionClass">Full class name.</param>
        /// <param name="sActionMember">Name of the method to call.</param>
        /// <param name="sEnableState">Menu item's enable state.</param>
        /// <param name="sVisibiltyState">Menu item's visibility state.</param>
        /// <param name="sCheckState">.Menu item's check state.</param>
        /// <param name="sActionParameter">Parameter to be delivered for Shortcut actions.</param>
        /// <param name="sToolTipTextExpression">Menu item's expression of tool tip.</param>
        public MainMenuItemElement(Registry oRegistry, String sPackageID, String sPath, String sDefaultLabel, String sItemType,
            String sMergeType, String sMergeOrder, String sShortcut, String sIconID, String sStatusBarText, String sActionType,
            String sActionClass, String sActionMember, String sEnableState, String sVisibiltyState, String sCheckState, String sActionParameter, 
            String sToolTipTextExpression) 
			: base(oRegistry, sPackageID) {
            m_NodeName = NODE_NAME;
            m_MergeOrder = Convert.ToInt32(sMergeOrder);

            // Parse full path
            this.MenuFullPath = sPath;

            string sXPath = m_ID == SEPARATOR_ID ?
                "menuItem[@id='" + m_ID +
                "' and ./@mergeOrder='" + sMergeOrder + "']" : "menuItem[@id='" + m_ID + "']";

            RestoreNode(oRegistry, sPackageID, sXPath);

            m_Node.Attributes.AddAttribute("id", m_ID);
            m_Node.Attributes.AddAttribute("mergeOrder", m_MergeOrder.ToString());

            if (sDefaultLabel != null) {
                m_Node.Attributes.AddAttribute("defaultLabel", sDefaultLabel);
            }

            if (sItemType != null) {
                m_Node.Attributes.AddAttribute("itemType", sItemType);
            }

            if (sActionType != null) {
                m_Node.Attributes.AddAttribute("actionType", sActionType);
            }

            if (sActionClass != null) {
                m_Node.Attributes.AddAttribute("actionClass", sActionClass);
            }

            if (sActionMember != null) {
                m_Node.Attributes.AddAttribute("actionMember", sActionMember);
            }

            if (sShortcut != null) {
                m_Node.Attributes.AddAttribute("shortcut", sShortcut);
            }

            if (sIconID != null) {
                m_Node.Attributes.AddAttribute("iconID", sIconID);
            }

            if (sStatusBarText != null) {
                m_Node.Attributes.AddAttribute("statusBarText", sStatusBarText);
            }

            if (sEnableState != null) {
                m_Node.Attributes.AddAttribute("enableState", sEnableState);
            }

            if (sVisibiltyState != null) {
                m_Node.Attributes.AddAttribute("visibilityState", sVisibiltyState);
            }

            if (sCheckState != null) {
                m_Node.Attributes.AddAttribute("checkState", sCheckState);
            }

            if (sMergeType != null) {
                m_Node.Attributes.AddAttribute("mergeType", sMergeType);
            }

            if (sActionParameter != null) {
                m_Node.Attributes.AddAttribute("actionParameter", sActionParameter);
            }

            if (sToolTipTextExpression !=null) {
                m_Node.Attributes.AddAttribute("toolTipExpression", sToolTipTextExpression);
            }
        }
		
        #region Private members
        // XPath Block related constants
        private const String NODE_NAME = "menuItem";
        protected const String PATH_SEPARATOR = "/";
        private const String SEPARATOR_ID = "-1";

        // Menu path.
        protected String m_Path;

        // Menu identifier.
        protected String m_ID;

        // Merger order of menu items.
        private int m_MergeOrder;

        /// <summary>
        /// Gets or sets full path of menu node, including menu node.
        /// </summary>
        /// <remarks>
        /// The setter splits path into parent path (path) and menu identifier (m_ID).
        /// </remarks>
        protected String MenuFullPath {
            get {
                return (m_Path == null) ? m_ID : m_Path + PATH_SEPARATOR + m_ID;                                   
            }
            set {
                String path = value;
                int lastIndex = path.LastIndexOf(PATH_SEPARATOR);
                if (lastIndex + 1 == path.Length) {
                    // A trailing slash is dropped first, so "File/Open/" splits like "File/Open".
                    path = path.Substring(0, lastIndex);
                    lastIndex = path.LastIndexOf(PATH_SEPARATOR);
                }

                // "File/Open" gives id "Open" and path "File"; "File" alone gives id "File" and no
                // parent path.
                if (lastIndex > -1) {
                    m_ID = path.Substring(lastIndex + 1);
                    m_Path = path.Substring(0, lastIndex);
                }
                else {
                    m_ID = path;
                    m_Path = null;
                }
            }
        }       

        /// <summary>
        /// Gets a block corresponding to specified string pattern.
        /// </summary>
        /// <param name="sXPath">XPath pattern.</param>
        protected void RestoreNode(Registry oRegistry, String sPackageID, String sXPath) {
            CRegistryNode refNode;
            // Each parent segment is made recursively through the one-path constructor, so missing
            // ancestors are created.
            CRegistryNode parentNode = (m_Path == null) ? m_Node : new MainMenuItemElement(oRegistry, sPackageID, m_Path).Node;
            CRegistryNode foundNode = parentNode.SelectSingleNode(sXPath);
            if (foundNode == null) {
                // Load the new child                
                refNode = null;
                // New items go before the node FindReferenceNode picks from the siblings that have
                // a merge order.
                if (m_MergeOrder > -1) 
                    refNode = FindReferenceNode(parentNode.SelectNodes("menuItem[@mergeOrder]"), "mergeOrder", m_MergeOrder);
                m_Node = parentNode.InsertBefore(NODE_NAME, refNode);
                return;
            }
            m_Node = foundNode;
            int nextMergeOrder = (m_Node.Attributes["mergeOrder"] != null) ? Convert.ToInt32(m_Node.Attributes["mergeOrder"]) : -1;
            // update data of this node if merge order is not -1
            if (m_MergeOrder > -1) {
                // relocate block in merge hierarchy if merge order was changed
                if (nextMergeOrder != m_MergeOrder) {
                    refNode = FindReferenceNode(parentNode.SelectNodes("menuItem[@mergeOrder]"), "mergeOrder", m_MergeOrder);
                    // The node is moved only when the reference is another item; otherwise it
                    // stays put.
                    if (refNode != null && refNode.Attributes["id"] != m_Node.Attributes["id"]) {
                        CRegistryNode node = parentNode.RemoveRegistryNode(m_Node);
                        m_Node = parentNode.InsertBefore(node, refNode);
                    }
                }
                // Attributes are cleared so that the constructor can rewrite them all; stale
                // values do not survive.
                m_Node.Attributes.ClearAttributes();
            }
        }
		#endregion
	}
}
