/*
 * Builds registry nodes for document management menus: a menuItems container under the package,
 * and menuItem nodes placed beneath it by a slash-separated path. A menu item constructor splits
 * its path into a parent path and an ID. RestoreNode then builds an element for the parent path,
 * which builds its own parent, until a top-level item hangs off the menuItems node. Existing nodes
 * are found by ID and moved when their merge order changes; new ones are inserted among siblings
 * by merge order.
 */
using System;


// Base class for Document Management Menu Resource Elements

namespace ELDENIA.ADK.UI.Registration.Elements
{
    public class DocumentManagementMenuItemsElement : DocumentManagementElement
    {
        private const string NODE_NAME = "menuItems";

        /// <summary>
        /// The node name is set before RestoreNode so the restored node is the menuItems container;
        /// derived menu item constructors find this container in m_Node when their bodies run.
        /// </summary>
        public DocumentManagementMenuItemsElement(Registry oRegistry, string sPackageID, string sAssembly, string sClassName, string sRevision) : base (oRegistry, sPackageID, sAssembly, sClassName, sRevision)
        {
            m_NodeName = NODE_NAME;
            RestoreNode();
        }
    }

    // Must be beneath a MenuItems Node. This Node is not a valid menu item. DOn't use it without a path
    // to the parent. In addition document management plugin should be priveliged so that the sActionClass
    // error can be ajusted.

    // The Menu Item Node ID is <actionClass>_<actionType>_<assmebly>
    // The class name and the assembly are from the action class
    public class DocumentManagementMenuItemElement : DocumentManagementMenuItemsElement
    {
        private const string NODE_NAME = "menuItem";
        protected const string PATH_SEPARATOR = "/";
        /// <summary>
        /// Every separator shares this ID, so lookups for separators also match mergeOrder to tell
        /// them apart.
        /// </summary>
        private const string SEPARATOR_ID = "-1";

        protected string m_Path;
        protected string m_ID;
        private int m_MergeOrder;

        private string m_Revision; // Used for creating the parent package action class

        private string m_Assembly;
        private string m_Class; // Used for creating the parent package action class

        // Restore the existing node, don't create a new one
        protected DocumentManagementMenuItemElement(Registry oRegistry, string sPackageID, string sPath, string sAssembly, string sActionClass, string sRevision) : base (oRegistry, sPackageID, sAssembly, sActionClass, sRevision)
        {
            m_NodeName = NODE_NAME;
            // With merge order -1, RestoreNode neither moves an existing node nor clears its
            // attributes, so parents built while walking a path keep their registered data; a
            // missing parent is inserted with no merge-order reference node.
            m_MergeOrder = -1;
            // Must run before RestoreNode, which reads the m_Path and m_ID set by this property.
            MenuFullPath = sPath;

            // These must be set before RestoreNode, which passes them on when it builds the parent
            // element.
            m_Class = sActionClass;
            m_Assembly = sAssembly;
            m_Revision = sRevision;

            string sXPath = "menuItem[@id='" + m_ID + "']";
            RestoreNode(oRegistry, sPackageID, sXPath);
            // A newly inserted node has no attributes, so the id is always written here.
            m_Node.Attributes.AddAttribute("id", m_ID);
        }

        // You can use this element when you filter for only callbacks (for strings and resources realted to the menu item)
        public DocumentManagementMenuItemElement(Registry oRegistry, string sPackageID, string sPath, string sMergeOrder, string sItemType, string sAssembly, string sActionClass, string sRevision) : base (oRegistry, sPackageID, sAssembly, sActionClass, sRevision)
        {
            m_NodeName = NODE_NAME;
            // Convert.ToInt32 turns a null merge order into 0 and throws FormatException on text
            // that is not an integer.
            m_MergeOrder = Convert.ToInt32(sMergeOrder);
            MenuFullPath = sPath;

            m_Class = sActionClass;
            m_Assembly = sAssembly;
            m_Revision = sRevision;

            string sXPath;
            // Example: path "File/-1" with merge order "5" selects menuItem[@id='-1' and
            // ./@mergeOrder='5'], so separators at orders 3 and 5 under File stay distinct nodes.
            if(m_ID == SEPARATOR_ID)
                sXPath = "menuItem[@id='" + m_ID + "' and ./@mergeOrder='" + sMergeOrder +  "']";
            else
                sXPath = "menuItem[@id='" + m_ID + "']";

            RestoreNode(oRegistry, sPackageID, sXPath);
            // RestoreNode clears an existing node's attributes when the merge order is zero or
            // more, so id, mergeOrder and any given optional attributes are written again.
            m_Node.Attributes.AddAttribute("id", m_ID);
            m_Node.Attributes.AddAttribute("mergeOrder", m_MergeOrder.ToString());
            if(sItemType != null) m_Node.Attributes.AddAttribute("itemType", sItemType);
        }

        // The Full registration
        public DocumentManagementMenuItemElement(Registry oRegistry, string sPackageID, string sPath, string sDefaultLabel, string sItemType, string sMergeType, string sMergeOrder, string sShortcut, string sIconID, string sStatusBarText, string sActionType, string sAssembly, string sActionClass, string sActionMember, string sEnableState, string sVisibiltyState, string sCheckState, string sActionParameter, string sToolTipExpression, string sRevision) : base (oRegistry, sPackageID, sAssembly, sActionClass, sRevision)
        {
            m_NodeName = NODE_NAME;
            m_MergeOrder = Convert.ToInt32(sMergeOrder);
            MenuFullPath = sPath;

            m_Class = sActionClass;
            m_Assembly = sAssembly;
            m_Revision = sRevision;

            string sXPath;
            if(m_ID == SEPARATOR_ID)
                sXPath = "menuItem[@id='" + m_ID + "' and ./@mergeOrder='" + sMergeOrder +  "']";
            else
                sXPath = "menuItem[@id='" + m_ID + "']";

            RestoreNode(oRegistry, sPackageID, sXPath);
            m_Node.Attributes.AddAttribute("id", m_ID);
            m_Node.Attributes.AddAttribute("mergeOrder", m_MergeOrder.ToString());
            // A null argument leaves its attribute absent, so re-registering a node without a
            // value drops that attribute.
            if(sDefaultLabel != null) m_Node.Attributes.AddAttribute("defaultLabel", sDefaultLabel);
            if(sItemType != null) m_Node.Attributes.AddAttribute("itemType", sItemType);
            if(sActionType != null) m_Node.Attributes.AddAttribute("actionType", sActionType);
            if(sActionClass != null) m_Node.Attributes.AddAttribute("actionClass", sActionClass);
            if(sActionMember != null) m_Node.Attributes.AddAttribute("actionMember", sActionMember);
            if(sShortcut != null) m_Node.Attributes.AddAttribute("shortcut", sShortcut);
            if(sIconID != null) m_Node.Attributes.AddAttribute("iconID", sIconID);
            if(sStatusBarText != null) m_Node.Attributes.AddAttribute("statusBarText", sStatusBarText);
            if(sEnableState != null) m_Node.Attributes.AddAttribute("enableState", sEnableState);
            if(sVisibiltyState != null) m_Node.Attributes.AddAttribute("visibilityState", sVisibiltyState);
            if(sCheckState != null) m_Node.Attributes.AddAttribute("checkState", sCheckState);
            if(sMergeType != null) m_Node.Attributes.AddAttribute("mergeType", sMergeType);
            if(sActionParameter != null) m_Node.Attributes.AddAttribute("actionParameter", sActionParameter);
            if(sToolTipExpression != null) m_Node.Attributes.AddAttribute("toolTipExpression", sToolTipExpression);
        }

        protected string MenuFullPath
        {
            // Rebuilds the full path as parent path, separator and ID, or just the ID for a
            // top-level item.
            get 
            { 
                if(m_Path == null)
                    return m_ID;
                else
                    return m_Path + PATH_SEPARATOR + m_ID;
            }
            set
            {
                // Example: "File/Open/" loses its trailing separator, giving ID "Open" and path
                // "File"; "Open" gives ID "Open" and a null path.
                string sTemp = value;
                int ilastpathsep = sTemp.LastIndexOf(PATH_SEPARATOR);
                if(ilastpathsep + 1 == sTemp.Length)
                {
                    sTemp = sTemp.Substring(0, ilastpathsep);
                    ilastpathsep = sTemp.LastIndexOf(PATH_SEPARATOR);
                }
                if(ilastpathsep > -1)
                {
                    m_ID = sTemp.Substring(ilastpathsep + 1);
                    m_Path = sTemp.Substring(0, ilastpathsep);
                }
                else
                {
                    m_ID = sTemp;
                    m_Path = null;
                }
            }
        }

        protected void RestoreNode(Registry oRegistry, string sPackageID, string sXPath)
        {
            CRegistryNode pNodeMergeAfter;

            // For a nested item the parent comes from an element built on m_Path through the
            // protected constructor, which recurses up the path; for a top-level item it is the
            // menuItems node the base constructor left in m_Node.
            CRegistryNode pParent = m_Path != null ? new DocumentManagementMenuItemElement(oRegistry, sPackageID, m_Path, m_Assembly, m_Class, m_Revision).Node : m_Node;
            CRegistryNode pExist = pParent.SelectSingleNode(sXPath);

            if(pExist == null)
            {
                pNodeMergeAfter = null;
                // A new node with merge order -1 gets a null reference node; otherwise
                // FindReferenceNode picks the reference from siblings that carry a mergeOrder
                // attribute.
                if(m_MergeOrder > -1)
                    pNodeMergeAfter = FindReferenceNode(pParent.SelectNodes("menuItem[@mergeOrder]"), "mergeOrder", m_MergeOrder);

                m_Node = pParent.InsertBefore(NODE_NAME, pNodeMergeAfter);
            }
            else
            {
                m_Node = pExist;
                // A missing stored mergeOrder counts as -1, so a node first created as a parent is
                // repositioned once it is registered with a real order.
                int iPrevMergeOrder = pExist.Attributes["mergeOrder"] != null ? Convert.ToInt32(pExist.Attributes["mergeOrder"]) : -1;
                if(m_MergeOrder > -1)
                {
                    if(iPrevMergeOrder != m_MergeOrder)
                    {
                        pNodeMergeAfter = FindReferenceNode(pParent.SelectNodes("menuItem[@mergeOrder]"), "mergeOrder", m_MergeOrder);
                        // The node is moved only when the reference found is a different node; if
                        // the reference is the node itself it stays in place.
                        if(pNodeMergeAfter != null && pNodeMergeAfter.Attributes["id"] != pExist.Attributes["id"])
                        {
                            CRegistryNode pNodeTemp = pParent.RemoveRegistryNode(pExist);
                            m_Node = pParent.InsertBefore(pNodeTemp, pNodeMergeAfter);
                        }
                    }
                    // Clearing lets the calling constructor write a fresh attribute set instead of
                    // mixing with stale values.
                    m_Node.Attributes.ClearAttributes();
                }
            }
        }
    }
}
