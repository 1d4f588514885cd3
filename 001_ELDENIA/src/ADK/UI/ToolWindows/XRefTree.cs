using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;

using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.CrossReferenceServices;
using ELDENIA.ADK.UI.Commands;
using ComCtrlsNet;
using ELDENIA.ADK.UI.Services;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// Tree view that displays the cross references of a business object.
	/// </summary>
	public class XRefTree : TreeView
	{
        private const int CCM_SETVERSION = 0x2007;
        private const int COMMON_CONTROLS_VERSION = 5;

        private System.ComponentModel.Container components = null;

        public XRefTree()
            : base()
        {
            InitializeComponent();

            // Enable double clicking.
            DoubleClick += new EventHandler(XRefTree_DoubleClick);
            KeyDown += new KeyEventHandler(XRefTree_KeyDown);

            // Assign graphics.
            ImageList = GraphicsServiceProvider.Instance.ImageList;

            // Reading Handle here forces the native window to be created inside the constructor,
            // so the message reaches the control before any nodes exist.
            User32.SendMessage(this.Handle, CCM_SETVERSION, COMMON_CONTROLS_VERSION, 0);
        }

        #region Clean Up Any Resources Being Used

        protected override void Dispose( bool disposing )
        {
            if(disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose( disposing );

        }

		#endregion
		#region Visual Studio Designer Generated Code
        ///<summary>
        ///Required method for Designer support - please
        ///do not modify the contents of this method with the code editor
        ///</summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
		}
		#endregion

        protected override CreateParams CreateParams
		{
            get
            {
                return base.CreateParams;
            }
		}

        /// <summary>
        /// A null object, one whose data is already disposed, or one carrying the Dirty status flag
        /// counts as corrupted; only a clean, live object is loaded.
        /// </summary>
        internal bool IsSeriouslyCorrupted(BCObjectBase scObj)
        {
            if (scObj == null)
                return true;
            if (((IDataDisposable)scObj.Data).IsDisposed)
                return true;
            if ((scObj.Status & BCBase.BCStates.Dirty) == 0)
                return false;
            // detect deleted records and do not attach them.
            return true;
        }

        /// <summary>
        /// Load the tree
        /// </summary>
        /// <param name="scObject"></param>
        /// <description>
        /// Adding the root node to the list of type
        /// </description>
        public void LoadTree(BCObjectBase scObject)
        {
            // The tree is cleared first, so a null or corrupted object leaves it empty instead of
            // showing the previous object's references.
            Nodes.Clear();

            if (scObject != null && !IsSeriouslyCorrupted(scObject))
            {
                XRefTreeNode root = null;
                // If building the structure throws, the finally block still adds the partly built
                // root (or the placeholder when the root was never made) and the exception then
                // propagates, so the sort below is skipped.
                try
                {
                    XRefTargetBase SCTreeDesc = XRefTargetBase.Create(scObject, typeof(UndefinedXRefTarget));
                    root = new XRefTreeNode(new XReferentTreeFolder(scObject, SCTreeDesc));
                    LoadTreeStructure(root, SCTreeDesc);

                }
                finally
                {
                    if (root != null)
                        Nodes.Add(root);
                    else
                        Nodes.Add(new TreeNode("Not supported"));
                }
            }

            // Sort the nodes
            TreeViewNodeSorter = System.Collections.Comparer.DefaultInvariant;
            Sort();

        }

        /// <summary>
        /// initial method for the recursive algorithm
        /// </summary>
        /// <param name="rootNode"></param>
        /// <param name="reference"></param>
        private void LoadTreeStructure(XRefTreeNode rootNode, XRefTargetBase reference)
        {
            // An undefined target yields a root with no children, because nothing is loaded
            // beneath it.
            if (reference != null && (!(reference is UndefinedXRefTarget)))
            {
                XReferentBase[] referents = reference.GetReferents();
                // The referents are sorted before they are placed, so folders and paths are
                // created in comparer order; a null result from GetReferents is left unsorted.
                if (referents != null)
                    Array.Sort(referents, reference.Comparer);
                // Folder nodes from the target's descendants must exist before referents are
                // placed, so that the search can find an existing parent folder instead of
                // building a new path.
                CreateSubnodes(rootNode, reference.GetTreeDescendants());

                // A first element of the no-references type stands for an empty result, and the
                // whole list is skipped.
                if (referents != null && referents.Length > 0
                    && ((referents[0]) as XReferent_NoCrossReferences) == null)
                {
                    //referents is the list of treeDesc who reference selected
                    foreach (XReferentBase xRef in referents)
                        PlaceReferentIntoTree(rootNode, xRef);
                }
                // This runs last, so folders that received no referents are pruned after every
                // referent has been placed.
                RemoveUnusedFolders(rootNode);
            }
        }

        private void RemoveUnusedFolders(XRefTreeNode parentNode)
        {
            // The loop walks backward because nodes are removed from the collection during the
            // walk. Children are pruned first, so a folder that holds only empty folders becomes
            // empty itself and is removed as well.
            for (int i = parentNode.Nodes.Count - 1; i >= 0; --i)
            {
                XRefTreeNode curNode = parentNode.Nodes[i] as XRefTreeNode;
                if (curNode != null)
                {
                    RemoveUnusedFolders(curNode);
                    XReferentTreeFolder folder = curNode.XRefDataObject as XReferentTreeFolder;
                    if (folder != null && curNode.Nodes.Count == 0)
                        parentNode.Nodes.Remove(curNode);
                }
           }
        }

        private void CreateSubnodes(XRefTreeNode parentNode, XReferentBase[] treeDescs)
        {
            if (treeDescs != null && treeDescs.Length > 0)
            {
                foreach (XReferentBase treeDesc in treeDescs)
                {
                    XRefTreeNode newNode = new XRefTreeNode(treeDesc);
                    if (treeDesc.DisplayXRefTargetSubtree && treeDesc.SCDataObject != null)
                    {
                        // A node that shows a target subtree gets that target's full structure
                        // loaded beneath it, and this recurses through LoadTreeStructure.
                        XRefTargetBase subSCTreeDesc = XRefTargetBase.Create(treeDesc.SCDataObject, null);
                        if (subSCTreeDesc != null)
                        {
                            LoadTreeStructure(newNode, subSCTreeDesc);
                        } //end if SCTreeDesc != null
                    }// end if it's sport structure check
                    parentNode.Nodes.Add(newNode);
                    // The descendants' own tree descendants are added beneath the new node, in
                    // addition to any target subtree loaded above.
                    CreateSubnodes(newNode, treeDesc.GetTreeDescendants());
                    if(parentNode.XRefDataObject.StartExpanded)
                        parentNode.Expand();

                } //end foreach treeDesc
            }//end if treeDesc is not empty
        }

        //description - check placement of the referent
        private void PlaceReferentIntoTree(XRefTreeNode rootNode, XReferentBase referent)
        {
            if (rootNode == null)
                throw new ArgumentException("Unexpected nulll value", "rootNode");

            if (referent as XReferent_NoCrossReferences != null)
                return;

            // Both ID and Tag must match, so the same ID under a different tag gets a separate
            // node.
            XRefTreeNode referentNode = SearchTreeNodeRecursive(referent.ID, referent.Tag, rootNode);

            //referent is still not defined in the tree
            if (referentNode == null)
            {
                ArrayList parents = new ArrayList();
                XReferentBase curReferent = referent;
                XRefTreeNode parentNode = null;

                // This climbs the parent chain until it reaches an ancestor already in the tree,
                // collecting the missing ancestors root-first in the parents list. The parentNode
                // test only matters after a break, which leaves the loop anyway.
                while (curReferent.TreeParentXReferentObject != null ||
                        parentNode != null)
                {
                    curReferent = curReferent.TreeParentXReferentObject;
                    parentNode = SearchTreeNodeRecursive(curReferent.ID, curReferent.Tag, rootNode);

                    if (parentNode != null)
                        break;

                    parents.Insert(0, curReferent);
                }

                //for base case root has the parent, a tmp and error avoidance
                if (parentNode == null)
                    parentNode = rootNode;

                //create the basic path
                foreach (XReferentBase parent in parents)
                {
                    XRefTreeNode newNode = new XRefTreeNode(parent);
                    parentNode.Nodes.Add(newNode);
                    if(parentNode.XRefDataObject.StartExpanded)
                        parentNode.Expand();
                    parentNode = newNode;
                }
                XRefTreeNode node = new XRefTreeNode(referent);
                node.IsDirectReferent = true;

                XRefTargetBase tree;
                if (referent.DisplayXRefTargetSubtree && referent.SCDataObject != null)
                {
                    tree = XRefTargetBase.Create(referent.SCDataObject, null);
                    if (tree != null)
                    {
                        LoadTreeStructure(node, tree);
                    }
                }
                parentNode.Nodes.Add(node);//create the node representing the referent
                if (parentNode.XRefDataObject.StartExpanded)
                    parentNode.Expand();
            }
            //referent is already defined in the tree, just reset the XRefDataObject
            else
            {
                // A node first created as a folder or path element is turned into a direct
                // referent, and its data object is replaced.
                referentNode.XRefDataObject = referent;
                referentNode.IsDirectReferent = true;
            }
        }

        /// <summary>
        /// Protect from collapsing the root node.
        /// </summary>
        /// <param name="e"></param>
        protected override void OnBeforeCollapse(TreeViewCancelEventArgs e)
        {
            base.OnBeforeCollapse(e);
            // Only the top-level root is protected from collapsing, since it is the only node with
            // no Parent.
            if (e.Node.Parent == null)
                e.Cancel = true;
        }

        /// <summary>
        /// Protect from collapsing the root node.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void this_BeforeCollapse(object sender, TreeViewCancelEventArgs e)
        {
            if (e.Node==Nodes[0]) e.Cancel = true;
        }

        private void this_DoubleClick(object sender, System.EventArgs e)
        {
          XRefTreeNode node=(XRefTreeNode)SelectedNode;
          node.XRefDataObject.OpenEditor();
        }

        /// <summary>
        /// search the tree for the selected referent
        /// </summary>
        /// <param name="searchedID">the referent's unique identifier </param>
        /// <param name="searchedTag">the referent's tag.this may be null</param>
        /// <param name="rootNode">root of this subtree </param>
        /// <returns>null if the referents id and (if not null )tag does not exist, reference to the node otherwise</returns>
        private XRefTreeNode SearchTreeNodeRecursive(string searchedID, string searchedTag, XRefTreeNode rootNode)
        {
            return SearchTreeNodeRecursive(searchedID, searchedTag, rootNode, true);
        }

        private XRefTreeNode SearchTreeNodeRecursive(string searchedID, XRefTreeNode rootNode)
        {
            return SearchTreeNodeRecursive(searchedID, null, rootNode, false);
        }

        private XRefTreeNode SearchTreeNodeRecursive(string searchedID, string searchedTag, XRefTreeNode rootNode, bool useTag)
        {
            XReferentBase xReferent = rootNode.XRefDataObject;
            XRefTreeNode retVal = null;

            if (xReferent != null)
            {
                if (xReferent.ID == searchedID)
                {
                    if (! useTag || xReferent.Tag == searchedTag)
                        return rootNode;
                }
                // The recursion does not descend into a node that shows a target subtree, because
                // those children describe another object's references and must not match. The
                // top-level root is always searched, even when it shows a subtree.
                if (! rootNode.XRefDataObject.DisplayXRefTargetSubtree || rootNode.Parent == null)
                {
                    // we do not want to recurse through displayed target subtrees.
                    //retry for the children
                    foreach (XRefTreeNode child in rootNode.Nodes)
                    {
                        retVal = SearchTreeNodeRecursive(searchedID, searchedTag, child, useTag);
                        if (retVal != null)
                            break;
                    }
                }
            }
            return retVal;
        }
        #region Find Node By Id
        /// <summary>
        /// Given an Id find the corresponding node.
        /// </summary>
        /// <param name="searchedID">id of corresponding BCObject</param>
        /// <returns>found node or null</returns>
        internal XRefTreeNode GetNodeByID(string searchedID)
        {
            if (Nodes.Count > 0)
                return SearchTreeNodeRecursive(searchedID, (XRefTreeNode)Nodes[0]);
            else
                return null;
        }

        #endregion

        #region Mouse And Keyboard Handlers
        private void XRefTree_DoubleClick(object sender, System.EventArgs e)
        {
            XRefTreeNode node = SelectedNode as XRefTreeNode;
            if (node != null)
                node.XRefDataObject.OpenEditor();
        }

        
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);

            // ignore clicks outside of the client area (such as clicks to expand/collapse nodes).
            // the framework will return null if there is no node under a specified point.
            TreeNode nodeClicked = this.GetNodeAt(e.X, e.Y);
            // A click on blank space returns no node, so no menu appears there.
            if(nodeClicked != null)
            {
                switch (e.Button)
                {
                    case MouseButtons.Right:
                        XRefTreeNode classNode = GetNodeAt(e.X, e.Y) as XRefTreeNode;
                        if (classNode != null)
                        {
                            // The node is selected first because ShowContextMenu reads
                            // SelectedNode, not its node argument.
                            SelectedNode  = classNode;
                            ShowContextMenu(classNode, e.X, e.Y);
                        }
                        break;
                }
            }
        }

      

        private void XRefTree_KeyDown(object sender, KeyEventArgs e)
        {
            // Enter and the Apps key act only when no modifier is held.
            if ((e.Modifiers & (Keys.Control | Keys.Alt | Keys.Shift)) == 0)
            {
                if (Keys.Return == e.KeyData)
                {
                    XRefTreeNode classNode = SelectedNode as XRefTreeNode;
                    if (classNode != null)
                        classNode.XRefDataObject.OpenEditor();
                    e.Handled = true;
                }
                else if (e.KeyData == Keys.Apps)
                {
                    ShowContextMenu(this.SelectedNode);
                    e.Handled = true;
                }
            }
            else if ((e.Modifiers & (Keys.Control | Keys.Alt)) != 0 && ! ApplicationCommands.Debug.IsEmpty)
            {
                switch (e.KeyCode)
                {
                    case Keys.I:
                        // to aid with debugging
                        XRefTreeNode node = SelectedNode as XRefTreeNode;
                        if (node != null)
                        {
                            MessageBox.Show(node.ToString());
                        }
                        e.Handled = true;
                        break;
                }
            }
            else if ((e.Modifiers & Keys.Shift) != 0 && (e.Modifiers & (Keys.Control | Keys.Alt)) == 0)
            {
                switch (e.KeyCode)
                {
                    case Keys.F10:
                        ShowContextMenu(SelectedNode);
                        e.Handled = true;
                        break;
                }
            }
        }

        private void ShowContextMenu(TreeNode selectedNode)
        {
            // On the Keyboard context menu, the selected node is available for Popup placement
            int x=0, y=0;
            if (selectedNode != null)
            {
                Rectangle rect = selectedNode.Bounds;
                x = rect.Left;
                y = selectedNode.Bounds.Bottom; // bottom of the node
            }
            ShowContextMenu(selectedNode, x, y);
        }

        private void ShowContextMenu(TreeNode selectedNode, int x, int y)
        {
            // Show the context menu if this is an xRef item.
            XRefTreeNode classNode = SelectedNode as XRefTreeNode;
            if (classNode != null)
            {
                ContextMenuEx cm = classNode.XRefDataObject.ContextMenu;
                if (cm != null)
                    cm.TrackPopup(this.PointToScreen(new Point(x, y)), false);
            }
        }
        #endregion Mouse And Keyboard Handlers

    }

}
