/*
 * Wraps an ExplorerTree in a user control and re-publishes the tree's label-edit, expand,
 * collapse, check, select, key, mouse, focus and drag-and-drop notifications as its own events.
 * Each TreeNode is converted to a RenderClasses.RCBase, and for cancellable events the
 * subscriber's Cancel or Handled is copied back to the tree. Callers load the tree with
 * InitializeTree, or with ReinitializeExplorer, which clears it first, and may then call
 * SetStartupExpandedNodes. DisplayRootNode must be set before loading, because it decides whether
 * the root itself or only its children become the top-level nodes. Selection lives only in
 * NavTree: _selectedNode, CurrentNode and CurrentNodeID all read NavTree.SelectedNode, and setting
 * an ID searches each top-level node and selects the match. The control also places the context
 * menu for right-click, the Apps key or Shift+F10, shows prefix-icon tooltips as the mouse moves,
 * and auto-scrolls during drag-over.
 */
#pragma warning disable 1634, 1691
#pragma warning disable 108

using ELDENIA;
using ComCtrlsNet;
using ELDENIA.ADK.UI.Explorer;

using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using System.ComponentModel;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// A UserControl holding one docked ExplorerTree, and all public members work through that
	/// tree. Every node placed in it is expected to be an RCBase, because the handlers below
	/// hard-cast e.Node and throw InvalidCastException on any other TreeNode.
	/// </summary>
	public class ExplorerControl : UserControl
	{
        #region explorerEvents
		#region declarations
		/// <summary>
		/// Each event here is raised from a private NavTree_ handler below, and only when it has
		/// subscribers. Where the args carry Cancel or Handled, the handler copies that value back
		/// into the tree's own event args after the call, so subscribers can veto or consume the
		/// tree's action.
		/// </summary>
		[Category("Action"), Description("Fired after completion of rename/edit of nodes.")]
		public event ExplorerTreeEditNodeEventHandler ExplorerTreeBeforeRenameNode;
		[Category("Action"), Description("Fired after a node is renamed.")]
		public event ExplorerTreeEditNodeEventHandler ExplorerTreeAfterRenameNode;
		[Category("Action"), Description("Fired before any node is expanded.")]
		public event ExplorerTreeCancelEventHandler ExplorerTreeBeforeExpandNode;
		[Category("Action"), Description("Fired after any node is expanded.")]
		public event ExplorerTreeActionEventHandler ExplorerTreeAfterExpandNode;
		[Category("Action"), Description("Fired before any node is collapsed.")]
		public event ExplorerTreeCancelEventHandler ExplorerTreeBeforeCollapseNode;
		[Category("Action"), Description("Fired after any node is collapsed.")]
		public event ExplorerTreeActionEventHandler ExplorerTreeAfterCollapseNode;
		[Category("Action"), Description("Fired before the selection is about to change.")]
		public event ExplorerTreeActionEventHandler ExplorerTreeBeforeSelectNode;
		[Category("Action"), Description("Fired after the selection is changed.")]
		public event ExplorerTreeActionEventHandler ExplorerTreeAfterSelectNode;
		[Category("Action"), Description("Fired before a node is checked.")]
		public event ExplorerTreeCancelEventHandler ExplorerTreeBeforeCheck;
		[Category("Action"), Description("Fired after a node is checked.")]
		public event ExplorerTreeActionEventHandler ExplorerTreeAfterCheck;
		[Category("Mouse"), Description("Fired if any mouse button is pressed while the mouse cursor is over the TreeView control.")]
		public new event MouseEventHandler ExplorerTreeMouseDown;
		[Category("Mouse"), Description("Fired if any mouse button is released while the mouse cursor is over the TreeView control.")]
		public new event MouseEventHandler ExplorerTreeMouseUp;
		[Category("Mouse"), Description("Fired if the left mouse button is clicked while the mouse cursor is over the TreeView control.")]
		public event ExplorerTreeEventHandler ExplorerTreeClick;
		[Category("Mouse"), Description("Fired if the right mouse button is clicked while the mouse cursor is over the TreeView control.")]
		public event ExplorerTreeEventHandler ExplorerTreeDoubleClick;
		[Category("Mouse"), Description("Fired before any context menu (via mouse or keyboard) is about to pop up. Allows for customization.")]
		public event ExplorerTreeContextMenuHandler ExplorerTreeBeforeContextMenuPopup;
		[Category("Key"), Description("Fired if any key is pressed while the TreeView control has focus.")]
		public event ExplorerTreeKeyHandler ExplorerTreeKeyDown;
		[Category("Key"), Description("Fired if any key is released while the TreeView control has focus.")]
		public event ExplorerTreeKeyHandler ExplorerTreeKeyUp;
		[Category("Key"), Description("Fired if any key is pressed while the TreeView control has focus.")]
		public new event KeyPressEventHandler ExplorerTreeKeyPress;
		[Category("Mouse"), Description("Fires when the TreeControl gets focus.")]
		public new event System.EventHandler ExplorerTreeGotFocus;
		[Category("DragDrop"), Description("Occurs when a drag-and-drop operation enters the control's bounds.")]
		public new event ExplorerTreeDragEventHandler ExplorerTreeDragEnter;
		[Category("DragDrop"), Description("Occurs when a drag-and-drop operation is completed.")]
		public new event ExplorerTreeDragEventHandler ExplorerTreeDragDrop;
		[Category("DragDrop"), Description("Occurs when a drag-and-drop operation moves over the control's bounds.")]
		public new event ExplorerTreeDragEventHandler ExplorerTreeDragOver;
		[Category("DragDrop"), Description("Occurs when a drag-and-drop operation leaves the control's bounds.")]
		public new event EventHandler ExplorerTreeDragLeave;
		[Category("Mouse"), Description("Occurs when an item is dragged. Allows a drag-and-drop operation to be initiated")]
		public new event ExplorerTreeItemDragEventHandler ExplorerTreeItemDrag;
		[Category("Mouse"), Description("Occurs when the mouse pointer enters the list view control.")]
		public new event EventHandler ExplorerTreeMouseEnter;
		[Category("Mouse"), Description("Occurs when the mouse pointer leaves the list view control.")]
		public new event EventHandler ExplorerTreeMouseLeave;
		[Category("Mouse"), Description("Occurs when the mouse pointer hovers over the list view control.")]
		public new event EventHandler ExplorerTreeMouseHover;
		[Category("Mouse"), Description("Occurs when the mouse pointer has stopped moving over the list view control.")]
		public new event ExplorerTreeMouseEventHandler ExplorerTreeMouseMove;
		[Category("Drag"), Description("Defines whether this window allows children to be dragged")]
		public new event ExplorerTreeGetSourceEffectsEventHandler ExplorerTreeGetSourceEffects;
		[Category("Drag"), Description("Drag and Drop data transfer event.")]
		public new event ExplorerTreeCreateDataObjectEventHandler ExplorerTreeCreateDataObjectEvent;
		[Category("Drag"), Description("Drag and Drop data transfer event.")]
		public new event ExplorerTreeTransferDataEventHandler ExplorerTreeTransferData;
		#endregion
		#region delegates
		/// <summary>
		/// Handler signatures for the events above. Each pairs the usual sender with an
		/// Explorer-specific args type built around the RCBase node.
		/// </summary>
		public delegate void ExplorerTreeContextMenuHandler(object sender, ExplorerTreeContextMenuEventArgs e);
		public delegate void ExplorerTreeActionEventHandler(object sender, ExplorerNodeActionEventArgs e);
		public delegate void ExplorerTreeCancelEventHandler(object sender, ExplorerNodeCancelEventArgs e);
		public delegate void ExplorerTreeEditNodeEventHandler(object sender, ExplorerNodeRenameEventArgs e);
		public delegate void ExplorerTreeEventHandler(object sender, ExplorerNodeEventArgs e);
		public delegate void ExplorerTreeKeyHandler(object sender, ExplorerTreeKeyEventArgs e);
		public delegate void ExplorerTreeDragEventHandler(object sender, ExplorerTreeDragEventArgs e);
		public delegate void ExplorerTreeItemDragEventHandler(object sender, ExplorerTreeItemDragEventArgs e);
		public delegate void ExplorerTreeMouseEventHandler(object sender, ExplorerTreeMouseEventArgs e);
        public delegate void ExplorerTreeGetSourceEffectsEventHandler(object sender, ExplorerTreeGetSourceEffectsArgs e);
        public delegate void ExplorerTreeCreateDataObjectEventHandler(object sender, ExplorerTreeCreateDataObjectDataArgs e);
        public delegate void ExplorerTreeTransferDataEventHandler(object sender, ExplorerTreeTransferDataArgs e);
		#endregion
        #endregion

		#region FIELDS

		/// <summary>
		/// The wrapped tree. It is internal, so other code in the assembly can reach it directly,
		/// while outside callers use InternalExplorerTree.
		/// </summary>
		internal ExplorerTree NavTree;
		/// <summary>
		/// Default menu handed to ExplorerTreeBeforeContextMenuPopup. It stays null until
		/// ExplorerContextMenu is set, so no menu appears unless one is set or a handler supplies
		/// one.
		/// </summary>
		private System.Windows.Forms.ContextMenuStrip _contextMenu = null;
		/// <summary>
		/// Designer container that owns _toolTip.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.ToolTip _toolTip;
        /// <summary>
        /// Read by InitializeTree and SetStartupExpandedNodes. True means the passed root is itself
        /// added as a top-level node.
        /// </summary>
        private bool m_DisplayRootNode = true;
		#endregion

		public ExplorerControl()
		{
			// All child setup and event wiring happens here. The tree stays empty until
			// InitializeTree is called.
			InitializeComponent();
		}

		#region InitializeComponent()
		/// <summary>
		/// Builds NavTree and the tooltip, then subscribes a NavTree_ handler to each tree event it
		/// forwards. ShowRootLines starts false to agree with the default DisplayRootNode of true.
		/// The control's own drag events are routed into the same handlers, so a drag over either
		/// surface raises the same events.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.NavTree = new ExplorerTree();
			this._toolTip = new System.Windows.Forms.ToolTip(this.components);
			this._toolTip.Active = true;
			this.SuspendLayout();
			// 
			// NavTree
			// 
			this.NavTree.Dock = System.Windows.Forms.DockStyle.Fill;
			this.NavTree.FullRowSelect = true;
			this.NavTree.HideSelection = false;
			this.NavTree.ImageIndex = -1;
			this.NavTree.Indent = 15;
			this.NavTree.LabelEdit = true;
			this.NavTree.Location = new System.Drawing.Point(0, 0);
			this.NavTree.Name = "NavTree";
			this.NavTree.SelectedImageIndex = -1;
			this.NavTree.ShowRootLines = false;
			this.NavTree.Size = new System.Drawing.Size(200, 448);
			this.NavTree.TabIndex = 0;
			this.NavTree.BeforeLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.NavTree_BeforeLabelEdit);
			this.NavTree.CreateDataObjectEvent += new ExplorerTree.ExplorerTreeCreateDataObjectEventHandler(this.NavTree_CreateDataObjectEvent);
			this.NavTree.KeyDown += new System.Windows.Forms.KeyEventHandler(this.NavTree_KeyDown);
			this.NavTree.BeforeExpand += new System.Windows.Forms.TreeViewCancelEventHandler(this.NavTree_BeforeExpand);
			this.NavTree.MouseDown += new System.Windows.Forms.MouseEventHandler(this.NavTree_MouseDown);
			this.NavTree.AfterExpand += new System.Windows.Forms.TreeViewEventHandler(this.NavTree_AfterExpand);
			this.NavTree.GetSourceEffectsEvent += new ExplorerTree.ExplorerTreeGetSourceEffectsEventHandler(this.NavTree_GetSourceEffectsEvent);
			this.NavTree.AfterCollapse += new System.Windows.Forms.TreeViewEventHandler(this.NavTree_AfterCollapse);
			this.NavTree.GotFocus += new System.EventHandler(this.NavTree_GotFocus);
			this.NavTree.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.NavTree_KeyPress);
			this.NavTree.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.NavTree_AfterCheck);
			this.NavTree.DragOver += new System.Windows.Forms.DragEventHandler(this.NavTree_DragOver);
			this.NavTree.MouseHover += new System.EventHandler(this.NavTree_MouseHover);
			this.NavTree.DragDrop += new System.Windows.Forms.DragEventHandler(this.NavTree_DragDrop);
			this.NavTree.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.NavTree_AfterSelect);
			this.NavTree.BeforeSelect += new System.Windows.Forms.TreeViewCancelEventHandler(this.NavTree_BeforeSelect);
			this.NavTree.AfterLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.NavTree_AfterLabelEdit);
			this.NavTree.MouseEnter += new System.EventHandler(this.NavTree_MouseEnter);
			this.NavTree.BeforeCollapse += new System.Windows.Forms.TreeViewCancelEventHandler(this.NavTree_BeforeCollapse);
			this.NavTree.Click += new System.EventHandler(this.NavTree_Click);
			this.NavTree.DoubleClick += new System.EventHandler(this.NavTree_DoubleClick);
			this.NavTree.MouseUp += new System.Windows.Forms.MouseEventHandler(this.NavTree_MouseUp);
			this.NavTree.MouseMove += new System.Windows.Forms.MouseEventHandler(this.NavTree_MouseMove);
			this.NavTree.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.NavTree_ItemDrag);
			this.NavTree.MouseLeave += new System.EventHandler(this.NavTree_MouseLeave);
			this.NavTree.DragEnter += new System.Windows.Forms.DragEventHandler(this.NavTree_DragEnter);
			this.NavTree.KeyUp += new System.Windows.Forms.KeyEventHandler(this.NavTree_KeyUp);
			this.NavTree.BeforeCheck += new System.Windows.Forms.TreeViewCancelEventHandler(this.NavTree_BeforeCheck);
			this.NavTree.DragLeave += new System.EventHandler(this.NavTree_DragLeave);
			this.NavTree.TransferDataEvent += new ExplorerTree.ExplorerTreeTransferDataEventHandler(this.NavTree_TransferDataEvent);
			this.NavTree.Validating += new System.ComponentModel.CancelEventHandler(this.NavTree_Validating);
			// 
			// ExplorerControl
			// 
			this.Controls.Add(this.NavTree);
			this.Name = "ExplorerControl";
			this.Size = new System.Drawing.Size(200, 448);
			this.DragEnter += new System.Windows.Forms.DragEventHandler(this.ExplorerControl_DragEnter);
			this.DragLeave += new System.EventHandler(this.ExplorerControl_DragLeave);
			this.DragDrop += new System.Windows.Forms.DragEventHandler(this.ExplorerControl_DragDrop);
			this.DragOver += new System.Windows.Forms.DragEventHandler(this.ExplorerControl_DragOver);
			this.ResumeLayout(false);
		}
		#endregion

        #region explorerEventFirings
		#region beforeRenameNode

		/// <summary>
		/// Runs before the label editor opens, and a subscriber setting Cancel keeps the node out
		/// of edit mode. The args start from the tree's CancelEdit, so subscribers see an earlier
		/// cancel.
		/// </summary>
		private void NavTree_BeforeLabelEdit(object sender, System.Windows.Forms.NodeLabelEditEventArgs e)
		{
			if (ExplorerTreeBeforeRenameNode != null) 
			{
				ExplorerNodeRenameEventArgs args = new ExplorerNodeRenameEventArgs((RenderClasses.RCBase)e.Node, e.CancelEdit, e.Label);
				ExplorerTreeBeforeRenameNode(this, args);
				e.CancelEdit = args.Cancel;
			}
		}
		#endregion
		#region afterRenameNode

		/// <summary>
		/// Runs when editing ends, and setting Cancel rejects the new text so the node keeps its
		/// old label. e.Label is null when the user cancels the edit, and that null is passed on
		/// unchanged.
		/// </summary>
		private void NavTree_AfterLabelEdit(object sender, System.Windows.Forms.NodeLabelEditEventArgs e)
		{
			if (ExplorerTreeAfterRenameNode != null) 
			{
                ExplorerNodeRenameEventArgs args = new ExplorerNodeRenameEventArgs((RenderClasses.RCBase)e.Node, e.CancelEdit, e.Label);
				ExplorerTreeAfterRenameNode(this, args);
				e.CancelEdit = args.Cancel;
			}
		} 
		#endregion
		#region beforeCollapseNode

		/// <summary>
		/// Setting Cancel in a subscriber leaves the node expanded.
		/// </summary>
		private void NavTree_BeforeCollapse(object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
		{
            if (ExplorerTreeBeforeCollapseNode != null)
			{
                ExplorerNodeCancelEventArgs args = new ExplorerNodeCancelEventArgs((RenderClasses.RCBase)e.Node, e.Action, e.Cancel);
                ExplorerTreeBeforeCollapseNode(this, args);
				e.Cancel = args.Cancel;
			}
		}
		#endregion
		#region afterCollapseNode

		/// <summary>
		/// Notification only: the node is already collapsed and nothing is read back.
		/// </summary>
		private void NavTree_AfterCollapse(object sender, System.Windows.Forms.TreeViewEventArgs e)
		{
            if (ExplorerTreeAfterCollapseNode != null)
			{
                ExplorerNodeActionEventArgs args = new ExplorerNodeActionEventArgs((RenderClasses.RCBase)e.Node, e.Action);
                ExplorerTreeAfterCollapseNode(this, args);
			}
		}
		#endregion
		#region beforeCheck

		/// <summary>
		/// Cancel from a subscriber keeps the check state from changing.
		/// </summary>
		private void NavTree_BeforeCheck(object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
		{
			if (ExplorerTreeBeforeCheck != null) 
			{
                ExplorerNodeCancelEventArgs args = new ExplorerNodeCancelEventArgs((RenderClasses.RCBase)e.Node, e.Action, e.Cancel);
                ExplorerTreeBeforeCheck(this, args);
				e.Cancel = args.Cancel;
			}
		}
		#endregion
		#region afterCheck

		private void NavTree_AfterCheck(object sender, System.Windows.Forms.TreeViewEventArgs e)
		{
			if (ExplorerTreeAfterCheck != null) 
			{
                ExplorerNodeActionEventArgs args = new ExplorerNodeActionEventArgs((RenderClasses.RCBase)e.Node, e.Action);
                ExplorerTreeAfterCheck(this, args);
			}
		}
		#endregion
		#region beforeExpand

		/// <summary>
		/// Cancel from a subscriber stops the expansion. This also covers the Expand calls made by
		/// InitializeTree and SetStartupExpandedNodes.
		/// </summary>
		private void NavTree_BeforeExpand(object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
		{
			if (ExplorerTreeBeforeExpandNode != null) 
			{
                ExplorerNodeCancelEventArgs args = new ExplorerNodeCancelEventArgs((RenderClasses.RCBase)e.Node, e.Action, e.Cancel);
                ExplorerTreeBeforeExpandNode(this, args);
				e.Cancel = args.Cancel;
			}
		}
		#endregion
		#region afterExpand

		private void NavTree_AfterExpand(object sender, System.Windows.Forms.TreeViewEventArgs e)
		{
			if (ExplorerTreeAfterExpandNode != null)
			{
                ExplorerNodeActionEventArgs args = new ExplorerNodeActionEventArgs((RenderClasses.RCBase)e.Node, e.Action);
                ExplorerTreeAfterExpandNode(this, args);
			}
		}
		#endregion
		#region get/set Image List

		/// <summary>
		/// Gets or sets a reference to the Image List member of the ExplorerTree control.
		/// </summary>
		[Category("Appearance")]
		public ImageList ImageList
		{
			get {return NavTree.ImageList;}
			set 
			{
				NavTree.ImageList = value;
				// Indent is set to 0 whenever a list is assigned, overriding the 15 set in
				// InitializeComponent. Assign Indent afterwards for different spacing.
				NavTree.Indent = 0;
			}
		}
		#endregion

		#region Get/Set ShowCheckBoxes

		/// <summary>
		/// Gets or sets a value indicating whether the tree nodes display check boxes.
		/// </summary>
		[Category("Behavior")]
		[Description("Gets or sets a value indicating whether the tree node checkboxes are visible.")]
		public bool ShowCheckBoxes
		{
			// If NavTree is null, the getter reports false and the setter ignores the write.
			get {return NavTree == null ? false : NavTree.CheckBoxes;}
			set {if (NavTree != null) NavTree.CheckBoxes = value;}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the tool tips for the prefix icon
		/// are visible.
		/// </summary>
		[Category("Behavior")]
		[Description("Gets or sets a value indicating whether the tool tips for the prefix icon are visible.")]
		public bool ShowPrefixIconToolTips
		{
			// _toolTip.Active also gates the tooltip work in NavTree_MouseMove and the clearing in
			// NavTree_MouseLeave, so turning it off stops both.
			get {return _toolTip.Active;}
			set {_toolTip.Active = value;}
		}
		#endregion

		/// <summary>
		/// Gets a reference to the Root Node of the explorer tree.
		/// For use as necessary.
		/// </summary>
		public RenderClasses.RCBase RootNode
		{
			get 
			{
				// Returns the first top-level node, or null for an empty tree. With
				// DisplayRootNode false, this is the first child of the root passed to
				// InitializeTree, not that root.
				return (NavTree.Nodes.Count > 0) ? (RenderClasses.RCBase)NavTree.Nodes[0] : null;
			}
		}

		/// <summary>
		/// Gets or selects the currently selected node.
		/// </summary>
		public RenderClasses.RCBase CurrentNode
		{
			// Reads the tree's live selection through _selectedNode.
			get {return _selectedNode;}
			// Selection goes by ID. A null value becomes an empty ID, which CurrentNodeID ignores,
			// so assigning null leaves the current selection as it is.
			set {this.CurrentNodeID = (value != null) ? value.ID : "";}
		}

		/// <summary>
		/// Gets or selects the SC of the currently selected node.
		/// </summary>
		public BusinessClasses.BCExplorerBase CurrentSCNode
		{
			get 
			{				
				// Null when nothing is selected; otherwise the SCReference held by the selected
				// node.
				return (this._selectedNode == null) ? null : this._selectedNode.SCReference;
			}
			// Looks the node up by the business object's ID, so it only selects a node whose own
			// ID equals that value.
			set {this.CurrentNodeID = (value != null) ? value.ID : "";}
		}

		/// <summary>
		/// Gets or sets the ID of the currently selected node.
		/// </summary>
		public string CurrentNodeID
		{
			get 
			{				
				return (this._selectedNode == null) ? null : this._selectedNode.ID;
			}
			set
			{
				try
				{					
					// Null or empty IDs are ignored rather than clearing the selection.
					if (!String.IsNullOrEmpty(value))
					{
						RenderClasses.RCBase node = null;

						// Searches each top-level node in order and stops at the first GetNode
						// match, so with duplicate IDs across roots the earliest root wins.
						foreach (RenderClasses.RCBase root in NavTree.Nodes)
						{
							node = root.GetNode(value);
							if (node != null) break;
						}

						// An unknown ID leaves the selection unchanged.
						if (node != null)
						{
							// Setting SelectedNode raises the tree's BeforeSelect and AfterSelect,
							// so the select events fire here too. EnsureVisible then expands the
							// node's ancestors and scrolls it into view.
							NavTree.SelectedNode = node;
							NavTree.SelectedNode.EnsureVisible();
						}
					}
				}
				catch(Exception ex)
				{
					// Failures are reported instead of thrown, so the setter does not pass the
					// exception on to the caller.
					CReports.ReportError(this, ex);
				}
			}
		}

		/// <summary>
		/// Get the node by the supplied ID.
		/// </summary>
		public RenderClasses.RCBase GetNodeByID(string ID)
		{
			// Uses the same search as the CurrentNodeID setter but does not select anything. It
			// returns null for a null or empty ID, for no match, and after reporting any
			// exception.
			try
			{
				if (!String.IsNullOrEmpty(ID))
				{
					RenderClasses.RCBase node = null;

					foreach (RenderClasses.RCBase root in NavTree.Nodes)
					{
						node = root.GetNode(ID);
						if (node != null) return node;
					}
				}
			}
			catch(Exception ex)
			{
				CReports.ReportError(this, ex);
			}

			return null;
		}

		#region FocusOnTree()
		/// <summary>
		/// Attempts to give the explorer tree focus.  This is usually not necessary
		/// unless tricky coding is being performed on the click or mouseDown event.
		/// </summary>
		public void FocusOnTree()
		{
			// Focus returns false if the tree cannot take focus, and that result is dropped.
			NavTree.Focus();
		}
		#endregion

		/// <summary>
		/// Gets or sets the context menu strip
		/// </summary>
		[Description("Gets or sets the context menu strip.")]
		public ContextMenuStrip ExplorerContextMenu
		{
			get {return _contextMenu;}
			set {_contextMenu = value;}
		}

		#region getExpandedNodesIDs()
		/// <summary>
		/// Retrieves all IDs of expanded nodes surpassing the root nodes
		/// </summary>
		public string[] ExpandedNodesIDs
		{
			set 
			{				
				// Both directions work only on RootNode's subtree. With DisplayRootNode false,
				// nodes under other top-level nodes are neither restored nor collected, and the
				// getter returns null for an empty tree.
				if (RootNode != null) RootNode.ExpandNodesByIDList(value);
			}
			get 
			{				
				return (RootNode == null) ? null : RootNode.GetExpandedNodesIDs();
			}
		}
		#endregion

		/// <summary>
		/// Returns an IEnumerable of Control which are
		/// the controls in the tree.  This is used
		/// for the Editors to show and hide the controls
		/// based on the active node.
		/// </summary>
		public IEnumerable<System.Windows.Forms.Control> ProvideActiveControlSet()
		{
			// Iterator method: nothing runs until it is enumerated, and it yields only NavTree.
			yield return NavTree;
		}

		/// <summary>
		/// Gets or sets whether the root node is displayed.
		/// If false, the children of the root node will be the
		/// top most nodes in the tree.
		/// </summary>
		[Category("Behavior")]
		[Description("Gets or sets a value indicating whether the root node is displayed.")]
		public bool DisplayRootNode
		{
			set 
			{
				// The value is stored for the next InitializeTree, and only ShowRootLines changes
				// at once. Nodes already loaded do not move, and root lines are turned on exactly
				// when the root is hidden.
				this.m_DisplayRootNode = value;
				this.NavTree.ShowRootLines = !value;
			}
			get {return this.m_DisplayRootNode;}
		}

		#region InitializeTree()

		/// <summary>
		/// Adds nodes on top of whatever the tree already holds; ReinitializeExplorer clears it
		/// first. A null rootNode does nothing.
		/// </summary>
		public void InitializeTree(RenderClasses.RCBase rootNode, string selectedNodeID = null)
		{
			if (rootNode != null)
			{
				rootNode.UpdateNode(true);				

				if (this.m_DisplayRootNode)
				{
					// Nodes[0] is rootNode only if the tree was empty before. Otherwise the
					// earlier first node is the one expanded.
					NavTree.Nodes.Add(rootNode);
					NavTree.Nodes[0].Expand();
				}
				else if (rootNode.Nodes.Count > 0)
				{
					// The children are copied into an array because AddRange takes one. The root
					// itself never enters the tree, so RootNode later returns its first child. An
					// empty root with DisplayRootNode false adds nothing.
					TreeNode[] nodes = new TreeNode[rootNode.Nodes.Count];
					rootNode.Nodes.CopyTo(nodes, 0);
					NavTree.Nodes.AddRange(nodes);
				}

				// An unknown selectedNodeID selects nothing, and the fallback below then applies.
				if (selectedNodeID != null) CurrentNodeID = selectedNodeID;

				// If nothing is selected yet, the first top-level node is chosen, but only when
				// rootNode has children. A shown root with no children is left unselected here.
				if (this.CurrentNode == null && rootNode.Nodes.Count > 0)
				{
					NavTree.SelectedNode = NavTree.Nodes[0];
				}
			}
		}
		#endregion

		#region SetStartupExpandedNodes()
		/// <summary>
		/// Expands the startup expanded tree nodes.
		/// It is best to call this method once to expand all the pinned nodes
		/// rather than calling the InitializeTree().
		/// </summary>
		public void SetStartupExpandedNodes()
		{
			// With the root shown, its children are walked, since InitializeTree already expanded
			// the root. Otherwise the top-level nodes are the root's children and are walked
			// directly.
			if (NavTree.Nodes.Count > 0)
			{
				if (this.m_DisplayRootNode)
				{
					SetStartupExpandedNodesInternal(NavTree.Nodes[0].Nodes);
				}
				else
				{
					SetStartupExpandedNodesInternal(NavTree.Nodes);
				}
			}
		}

		/// <summary>
		/// Walks every descendant depth-first, whether or not its parent is expanded. A
		/// StartExpanded node inside a collapsed branch is therefore expanded while the branch
		/// itself stays collapsed.
		/// </summary>
		private void SetStartupExpandedNodesInternal(TreeNodeCollection nodes)
		{
			foreach (RenderClasses.RCBase child in nodes)
			{
                // The StartExpanded flag of each node's SCReference decides. Nodes already
                // expanded are skipped, so the expand events do not fire again for them.
                if (child.SCReference.StartExpanded && !child.IsExpanded)
				{
					child.Expand();
				}

				if (child.Nodes.Count > 0)
				{
					SetStartupExpandedNodesInternal(child.Nodes);
				}
			}
		}
		#endregion

		#region ReleaseExplorer()
		/// <summary>
		/// Removing all nodes also leaves NavTree with no selection, so CurrentNode and
		/// CurrentNodeID return null afterwards.
		/// </summary>
		public void ReleaseExplorer()
		{
			CurrentNode = null;
			NavTree.Nodes.Clear();
		}
		#endregion

		#region ReinitializeExplorer()
		/// <summary>
		/// The parameter named RootNode hides the property of the same name inside this method. No
		/// selectedNodeID is passed, so the default first-node selection applies.
		/// </summary>
		public void ReinitializeExplorer(RenderClasses.RCBase RootNode)
		{
			ReleaseExplorer();
			InitializeTree(RootNode);
		}
		#endregion		
        #region MouseEvents
		#region mouseEnter

		private void NavTree_MouseEnter(object sender, System.EventArgs e)
		{
			if (ExplorerTreeMouseEnter != null) ExplorerTreeMouseEnter(this, e);
		}
		#endregion
		#region mouseHover

		private void NavTree_MouseHover(object sender, System.EventArgs e)
		{
			if (ExplorerTreeMouseHover != null) ExplorerTreeMouseHover(this, e);
		}
		#endregion
		#region mouseLeave

		private void NavTree_MouseLeave(object sender, System.EventArgs e)
		{
			//Tell the tool tip control that we are done with the tip right now
			if (_toolTip.Active) _toolTip.SetToolTip(NavTree, null);

			if (ExplorerTreeMouseLeave != null) ExplorerTreeMouseLeave(this, e);
		}
		#endregion
		#region mouseMove

		/// <summary>
		/// Works out the tooltip for the node under the mouse before raising ExplorerTreeMouseMove.
		/// The tooltip step runs only when tooltips are active and the tree has an ImageList, since
		/// the icon width comes from that list.
		/// </summary>
		private void NavTree_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			#region manage tool tip events
			if (_toolTip.Active && NavTree.ImageList != null)
			{
				try
				{					
					// This is an as-cast, so empty space or a non-RCBase node yields null, and the
					// else branch below clears the tip.
					RenderClasses.RCBase node = NavTree.GetNodeAt(e.X, e.Y) as RenderClasses.RCBase;
					if (node != null)
					{
						String tip = node.PrefixIconToolTip;
						if (tip != null && !String.IsNullOrEmpty(tip))
						{
							// TVM_GETITEMRECT takes the item handle in the first field of the RECT
							// and overwrites the RECT with the item's bounds. A wParam of 1 asks
							// for the label text only, so r.left becomes the left edge of the
							// text.
							RECT r = new RECT(Rectangle.Empty);
							r.left = node.Handle.ToInt32();
							if (User32.SendMessage(NavTree.Handle, (uint)User32.SendMessages.TVM_GETITEMRECT, 1, ref r) == 1)
							{
								int iconSize = NavTree.ImageList.ImageSize.Width;
								// The icon is taken to sit just left of the text with a 4-pixel
								// gap. Example: text starting at x=40 with 16-pixel images gives
								// icon bounds from x=20 up to 36, so a mouse at x=25 keeps the tip
								// and one at x=38 clears it.
								Rectangle iconBounds = Rectangle.FromLTRB(r.left - 4 - iconSize, r.top, r.left - 4, r.bottom);
								if (!iconBounds.Contains(e.X, e.Y)) tip = null;
							}
							else
								tip = null;
						}

						// SetToolTip is only called when the text changes, so moving within the
						// same icon does not re-set the tooltip on every event.
						if (_toolTip.GetToolTip(NavTree) != tip)
							_toolTip.SetToolTip(NavTree, tip);
					}
					else
						_toolTip.SetToolTip(NavTree, null);
				}
				catch (Exception ex)
				{
					// Errors here are reported, and the event below still fires.
					CReports.ReportError(ex);
				}
			}
			#endregion

			if (ExplorerTreeMouseMove != null)
			{
				// The node is null when the mouse is over empty space; the hard cast passes null
				// through.
				ExplorerTreeMouseEventArgs args = new ExplorerTreeMouseEventArgs((RenderClasses.RCBase)NavTree.GetNodeAt(e.X, e.Y), e.Button, e.Clicks, e.X, e.Y, e.Delta);
				ExplorerTreeMouseMove(this, args);
			}
		}
		#endregion
		#region showContextMenu()
		/// <summary>
		/// Keyboard path: places the menu at the bottom-left corner of the node's bounds, in tree
		/// client coordinates. With no node, x and y stay 0 and the overload below shows nothing.
		/// </summary>
		private void ShowContextMenu(RenderClasses.RCBase selectedNode)
		{
			int x = 0; int y = 0;

			//The selectedNode may not yet be assigned, because this can be called from the key down event too.
			if (selectedNode != null)
			{
				Rectangle bounds = selectedNode.Bounds;
				x = bounds.Left;
				y = selectedNode.Bounds.Bottom;
			}

			ShowContextMenu(selectedNode, x, y);
		}

		/// <summary>
		/// x and y are NavTree client coordinates and are converted to screen coordinates for Show.
		/// Nothing opens without a node. The popup event fires even when _contextMenu is null, so a
		/// handler can supply the menu.
		/// </summary>
		private void ShowContextMenu(RenderClasses.RCBase selectedNode, int x, int y)
		{
			if (selectedNode != null)
			{
				ExplorerTreeContextMenuEventArgs args = new ExplorerTreeContextMenuEventArgs(_contextMenu, selectedNode);
				if (ExplorerTreeBeforeContextMenuPopup != null) ExplorerTreeBeforeContextMenuPopup(this, args);
				// A handler may replace or null the menu. The change applies to this popup only,
				// and later popups start again from ExplorerContextMenu.
				ContextMenuStrip menu = args.ContextMenu;

				if (menu != null) menu.Show(NavTree.PointToScreen(new Point(x, y)));
			}
		}
		#endregion
        #endregion

        /// <summary>
        /// The internal tree control which provides the Explorer functionality.
        /// This is provided in case the user of this control needs to have access to the tree for
        /// some reason.
        /// </summary>
        [Obsolete("Do not use this property until it is really inevitable", false)]
        public ExplorerTree InternalExplorerTree
        {
            // Returns the live NavTree rather than a copy, so settings changed through it affect
            // this control directly.
            get { return this.NavTree; }
        }

		#region dragEvents
        #region Drag and Drop
        /// <summary>
        /// DragEventArgs.X and Y are screen coordinates, so they are converted to tree client
        /// coordinates to find the node under the cursor. The node is null over empty space or over
        /// a non-RCBase node, and e.Effect is not read back here.
        /// </summary>
        private void NavTree_DragDrop(object sender, DragEventArgs e)
        {
            if (ExplorerTreeDragDrop != null)
            {
                ExplorerTreeDragEventArgs args = new ExplorerTreeDragEventArgs(NavTree.GetNodeAt(NavTree.PointToClient(new Point(e.X, e.Y))) as RenderClasses.RCBase, e.Data, e.KeyState, e.X, e.Y, e.AllowedEffect, e.Effect);
                ExplorerTreeDragDrop(this, args);
            }
        }
        /// <summary>
        /// Same conversion as DragDrop. The subscriber's Effect is not copied back after this
        /// event.
        /// </summary>
        private void NavTree_DragEnter(object sender, DragEventArgs e)
        {
            if (ExplorerTreeDragEnter != null)
            {
                ExplorerTreeDragEventArgs args = new ExplorerTreeDragEventArgs(NavTree.GetNodeAt(NavTree.PointToClient(new Point(e.X, e.Y))) as RenderClasses.RCBase, e.Data, e.KeyState, e.X, e.Y, e.AllowedEffect, e.Effect);
                ExplorerTreeDragEnter(this, args);
            }
        }
        private void NavTree_DragLeave(object sender, System.EventArgs e)
        {
            if (ExplorerTreeDragLeave != null) ExplorerTreeDragLeave(this, e);
        }
        /// <summary>
        /// Subscribers choose the drop effect through args.Effect, which is written back to the
        /// tree. Auto-scrolling sits inside the subscriber check, so with no ExplorerTreeDragOver
        /// subscriber the tree does not scroll during drags.
        /// </summary>
        private void NavTree_DragOver(object sender, DragEventArgs e)
        {
            if (ExplorerTreeDragOver != null)
            {
                ExplorerTreeDragEventArgs args = new ExplorerTreeDragEventArgs(NavTree.GetNodeAt(NavTree.PointToClient(new Point(e.X, e.Y))) as RenderClasses.RCBase, e.Data, e.KeyState, e.X, e.Y, e.AllowedEffect, e.Effect);
                ExplorerTreeDragOver(this, args);
                e.Effect = args.Effect;

                #region Scroll the list when we are near the edges

                // Width, in pixels, of the band along each edge that triggers scrolling.
                int ScrollZone = 15;

                Point CursorLocation = NavTree.PointToClient(new Point(e.X, e.Y));

                // Each DragOver inside a band scrolls one line, so holding the cursor there keeps
                // scrolling as DragOver repeats.
                if (CursorLocation.Y < ScrollZone)        //top zone
                {
                    //Scroll up
                    User32.SendMessage(NavTree.Handle, (uint)User32.WindowsMessages.WM_VSCROLL, (int)User32.ScrollBarCommands.SB_LINEUP, 0);
                }

                // The upper limit leaves out points past the client area, such as over a
                // scrollbar. Example: with a client height of 400, Y from 386 to 399 scrolls down.
                if (CursorLocation.Y > (NavTree.ClientSize.Height - ScrollZone) && CursorLocation.Y < NavTree.ClientSize.Height)  //bottom
                {
                    //Scroll down
                    User32.SendMessage(NavTree.Handle, (uint)User32.WindowsMessages.WM_VSCROLL, (int)User32.ScrollBarCommands.SB_LINEDOWN, 0);
                }

                // Left and top have no lower bound, so any X or Y under 15, negative values
                // included, scrolls.
                if (CursorLocation.X < ScrollZone)  //left
                {
                    //Scroll left
                    User32.SendMessage(NavTree.Handle, (uint)User32.WindowsMessages.WM_HSCROLL, (int)User32.ScrollBarCommands.SB_LINELEFT, 0);
                }

                // Example: with a client width of 200, X from 186 to 199 scrolls right.
                if (CursorLocation.X > (NavTree.ClientSize.Width - ScrollZone) && CursorLocation.X < NavTree.ClientSize.Width) //right
                {
                    //Scroll right
                    User32.SendMessage(NavTree.Handle, (uint)User32.WindowsMessages.WM_HSCROLL, (int)User32.ScrollBarCommands.SB_LINERIGHT, 0);
                }

                #endregion
            }
        }
        /// <summary>
        /// Hard cast, so e.Item must be an RCBase. No DoDragDrop call is made here; this handler
        /// only forwards the node and the button.
        /// </summary>
        private void NavTree_ItemDrag(object sender, ItemDragEventArgs e)
        {
            if (ExplorerTreeItemDrag != null) ExplorerTreeItemDrag(this, new ExplorerTreeItemDragEventArgs((RenderClasses.RCBase)e.Item, e.Button));
        }
        /// <summary>
        /// Drag events on the control itself reuse the tree handlers, with this control as sender,
        /// which those handlers ignore. Any exception is reported here instead of propagating.
        /// </summary>
        private void ExplorerControl_DragOver(object sender, System.Windows.Forms.DragEventArgs e)
        {
            try
            {
                NavTree_DragOver(sender, e);
            }
            catch(Exception ex)
            {
                CReports.ReportError(this, ex);
            }
        }
        private void ExplorerControl_DragLeave(object sender, System.EventArgs e)
        {
            try
            {
                NavTree_DragLeave(sender, e);
            }
            catch(Exception ex)
            {
                CReports.ReportError(this, ex);
            }
        }
        private void ExplorerControl_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
        {
            try
            {
                NavTree_DragEnter(sender, e);
            }
            catch(Exception ex)
            {
                CReports.ReportError(this, ex);
            }
        }
        /// <summary>
        /// Same wrapping as ExplorerControl_DragOver; the tree's own DragDrop path has no such
        /// catch.
        /// </summary>
        private void ExplorerControl_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
        {
            try
            {
                NavTree_DragDrop(sender, e);
            }
            catch(Exception ex)
            {
                CReports.ReportError(this, ex);
            }
        }
        #endregion
		#endregion

		#region clickEvents
        #region getFocus
        /// <summary>
        /// Passes on the original sender, which is NavTree, and the same EventArgs.
        /// </summary>
        private void NavTree_GotFocus(object sender, EventArgs e)
        {
            if (this.ExplorerTreeGotFocus != null)
            {
                this.ExplorerTreeGotFocus(sender, e);
            }
        }
        #endregion

        #region GetSourceEffectsEvent
        /// <summary>
        /// Subscribers get the tree's own args object, so values they set reach ExplorerTree with
        /// no copy-back needed.
        /// </summary>
        private void NavTree_GetSourceEffectsEvent(object sender, ExplorerTreeGetSourceEffectsArgs e)
        {
            if (this.ExplorerTreeGetSourceEffects != null)
            {
                this.ExplorerTreeGetSourceEffects(sender, e);
            }
        }
        #endregion

        #region TransferDataEvent
        /// <summary>
        /// Passes the tree's args object through unchanged, as for GetSourceEffects.
        /// </summary>
        private void NavTree_TransferDataEvent(object sender, ExplorerTreeTransferDataArgs e)
        {
            if (this.ExplorerTreeTransferData != null)
            {
                this.ExplorerTreeTransferData(sender, e);
            }
        }
        #endregion

        #region CreateDataObjectEvent
        /// <summary>
        /// Passes the tree's args object through unchanged, as for GetSourceEffects.
        /// </summary>
        private void NavTree_CreateDataObjectEvent(object sender, ExplorerTreeCreateDataObjectDataArgs e)
        {
            if (this.ExplorerTreeCreateDataObjectEvent != null)
            {
                this.ExplorerTreeCreateDataObjectEvent(sender, e);
            }
        }
        #endregion
        #region keyDown

        /// <summary>
        /// Subscribers run first and may set Handled. The context-menu keys below are checked
        /// afterwards regardless of Handled.
        /// </summary>
        private void NavTree_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (ExplorerTreeKeyDown != null)
            {
                // The args carry the current selection, not a node under the cursor, and it is
                // null when nothing is selected.
                ExplorerTreeKeyEventArgs args = new ExplorerTreeKeyEventArgs(_selectedNode, e.KeyData);
                ExplorerTreeKeyDown(this, args);
                e.Handled = args.Handled;
            }

            // Apps, the menu key, or Shift+F10 opens the context menu under the selected node.
            // Shift is tested as a bit, so Ctrl+Shift+F10 also qualifies.
            if (e.KeyCode == Keys.Apps)
            {
                ShowContextMenu(_selectedNode);
            }
            else if ((e.Modifiers & Keys.Shift) != 0)
            {
                switch (e.KeyCode)
                {
                    case Keys.F10:
                        ShowContextMenu(_selectedNode);
                        break;
                    default:
                        break;
                }
            }
        }
        #endregion
        #region keyPress

        private void NavTree_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            if (ExplorerTreeKeyPress != null)
            {
                // Subscribers get a new KeyPressEventArgs with the same character. Their Handled
                // is copied back, which stops the tree from processing the key.
                KeyPressEventArgs args = new KeyPressEventArgs(e.KeyChar);
                ExplorerTreeKeyPress(this, args);
                e.Handled = args.Handled;
            }
        }
        #endregion
        #region keyUp

        private void NavTree_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (ExplorerTreeKeyUp != null)
            {
                ExplorerTreeKeyEventArgs args = new ExplorerTreeKeyEventArgs(_selectedNode, e.KeyData);
                ExplorerTreeKeyUp(this, args);
                e.Handled = args.Handled;
            }
        }
        #endregion
        #region beforeSelect

        /// <summary>
        /// Only the node and the action are forwarded. e.Cancel is neither passed nor read back, so
        /// subscribers cannot veto the selection.
        /// </summary>
        private void OnBeforeSelect(RenderClasses.RCBase eNode, TreeViewAction eAction)
        {
            if (ExplorerTreeBeforeSelectNode != null)
            {
                ExplorerNodeActionEventArgs args = new ExplorerNodeActionEventArgs(eNode, eAction);
                ExplorerTreeBeforeSelectNode(this, args);
            }
        }
        private void NavTree_BeforeSelect(object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
        {
            OnBeforeSelect((RenderClasses.RCBase)e.Node, e.Action);
        }
        #endregion
        #region afterSelect

        private void OnAfterSelect(RenderClasses.RCBase eNode, TreeViewAction eAction)
        {
            if (ExplorerTreeAfterSelectNode != null)
            {
                ExplorerNodeActionEventArgs args = new ExplorerNodeActionEventArgs(eNode, eAction);
                ExplorerTreeAfterSelectNode(this, args);
            }
        }
        private void NavTree_AfterSelect(object sender, System.Windows.Forms.TreeViewEventArgs e)
        {
            this._selectedNode = (RenderClasses.RCBase)e.Node;
            OnAfterSelect((RenderClasses.RCBase)e.Node, e.Action);
        }
        #endregion
        #region mouseDown

        /// <summary>
        /// Button of the latest MouseDown, read by NavTree_DoubleClick. Any button other than Left
        /// is stored as Right.
        /// </summary>
        private MouseButtons _lastMouseButtonClicked;

        private void NavTree_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left) _lastMouseButtonClicked = MouseButtons.Left;
            else _lastMouseButtonClicked = MouseButtons.Right;

            // Raised with this control as sender and the tree's own args, so coordinates stay in
            // tree client space.
            if (ExplorerTreeMouseDown != null) ExplorerTreeMouseDown(this, e);
        }
        #endregion
        #region mouseUp

        /// <summary>
        /// Subscribers see MouseUp first. Then a right-button release over a node selects that
        /// node, raising the select events, and opens the context menu at the release point.
        /// </summary>
        private void NavTree_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (ExplorerTreeMouseUp != null) ExplorerTreeMouseUp(this, e);

            if (NavTree.GetNodeAt(e.X, e.Y) != null)
            {
                switch (e.Button)
                {
                    case MouseButtons.Right:
                        TreeNode thisNode = NavTree.GetNodeAt(e.X, e.Y);

                        if (thisNode != null)
                        {
                            // Selecting before showing the menu keeps _selectedNode and the menu's
                            // node in agreement for ExplorerTreeBeforeContextMenuPopup handlers.
                            if (NavTree.SelectedNode != thisNode) NavTree.SelectedNode = thisNode;
                            ShowContextMenu(thisNode as RenderClasses.RCBase, e.X, e.Y);
                        }
                        break;

                    default:
                        break;
                }
            }
        }
        #endregion
        #region doubleClick

        /// <summary>
        /// Fires only when the last MouseDown was the left button. The args carry the selected
        /// node, which is not necessarily the one under the cursor.
        /// </summary>
        private void NavTree_DoubleClick(object sender, System.EventArgs e)
        {
            if (_lastMouseButtonClicked == MouseButtons.Left && ExplorerTreeDoubleClick != null)
            {
                ExplorerNodeEventArgs args = new ExplorerNodeEventArgs(_selectedNode);
                ExplorerTreeDoubleClick(this, args);
            }
        }
        #endregion
        #region click

        /// <summary>
        /// No button check is made here, unlike DoubleClick, and the args carry the current
        /// selection.
        /// </summary>
        private void NavTree_Click(object sender, System.EventArgs e)
        {
            if (ExplorerTreeClick != null)
            {
                ExplorerNodeEventArgs args = new ExplorerNodeEventArgs(_selectedNode);
                ExplorerTreeClick(this, args);
            }
        }
        #endregion
		#endregion
		#endregion
        #region Backing field accessors

        /// <summary>
        /// Not a stored field: it reads NavTree.SelectedNode on each access and returns null when
        /// nothing is selected or the selection is not an RCBase. Values assigned to it are
        /// dropped.
        /// </summary>
        private RenderClasses.RCBase _selectedNode
        {
            set {}
            get { return this.NavTree.SelectedNode as RenderClasses.RCBase; }
        }
        #endregion

        /// <summary>
        /// Validating runs when focus is leaving the tree. An open label edit is ended with
        /// EndEdit(true), which cancels it, so the typed text is discarded.
        /// </summary>
        private void NavTree_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (this.NavTree.SelectedNode != null && this.NavTree.SelectedNode.IsEditing)
            {
                this.NavTree.SelectedNode.EndEdit(true);
            }
        }
	}
}
