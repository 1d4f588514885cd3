/*
 * Event argument types for explorer tree events, most built around an RCBase node.
 * ExplorerNodeEventArgs holds the node and an optional Info object. ExplorerNodeActionEventArgs
 * adds the TreeViewAction, and ExplorerNodeCancelEventArgs adds a Cancel flag on top of that.
 * ExplorerNodeRenameEventArgs carries the proposed label with its own Cancel flag.
 * ExplorerTreeContextMenuEventArgs stands apart, pairing a ContextMenuStrip with the selected
 * node.
 */
using System;
using System.Windows.Forms;
using ELDENIA.ADK;
using ELDENIA.ADK.UI.RenderClasses;

namespace ELDENIA.ADK.UI
{
    public class ExplorerNodeEventArgs : EventArgs
    {
        private RCBase _node;

        /// <summary>
        /// Info stays null with this constructor; use the two-argument form to attach extra data.
        /// </summary>
        public ExplorerNodeEventArgs(RCBase RCObject)
        {
            _node = RCObject;
            Info = null;
        }

        public ExplorerNodeEventArgs(RCBase RCObject, object info)
        {
            _node = RCObject;
            Info = info;
        }

        public RCBase Node
        {
            get { return _node; }
        }

        /// <summary>
        /// Only the constructors set Info, so it is fixed once the args are built.
        /// </summary>
        public object Info { get; private set; }
    }

    public class ExplorerNodeActionEventArgs : ExplorerNodeEventArgs
    {
        private TreeViewAction _action;

        public ExplorerNodeActionEventArgs(RCBase RCObject, TreeViewAction Action)
            : base(RCObject)
        {
            _action = Action;
        }

        public TreeViewAction Action
        {
            get { return _action; }
        }
    }

    public class ExplorerNodeCancelEventArgs : ExplorerNodeActionEventArgs
    {
        private bool _cancel;

        public ExplorerNodeCancelEventArgs(RCBase RCObject, TreeViewAction Action, bool Cancel)
            : base(RCObject, Action)
        {
            _cancel = Cancel;
        }

        /// <summary>
        /// Starts from the constructor argument, but unlike the other members it can be changed by
        /// a handler afterwards.
        /// </summary>
        public bool Cancel
        {
            get { return _cancel; }
            set { _cancel = value; }
        }

    }

    public class ExplorerNodeRenameEventArgs : ExplorerNodeEventArgs
    {
        private string _label;
        private bool _cancel;

        public ExplorerNodeRenameEventArgs(RCBase RCObject, bool CancelEdit, string NewLabel)
            : base(RCObject)
        {
            _label = NewLabel;
            _cancel = CancelEdit;
        }

        public string NewLabel
        {
            get { return _label; }
        }

        /// <summary>
        /// Settable after construction, like ExplorerNodeCancelEventArgs.Cancel, but this class
        /// does not inherit the Action member.
        /// </summary>
        public bool Cancel
        {
            get { return _cancel; }
            set { _cancel = value; }
        }

    }

    public class ExplorerTreeContextMenuEventArgs : EventArgs
    {
        private ContextMenuStrip _contextMenu;
        private RCBase _selectedNode;

        public ExplorerTreeContextMenuEventArgs(ContextMenuStrip ContextMenu, RCBase SelectedNode)
        {
            _contextMenu = ContextMenu;
            _selectedNode = SelectedNode;
        }

        /// <summary>
        /// Settable, so a handler may swap in a different menu, while SelectedNode stays read-only.
        /// </summary>
        public ContextMenuStrip ContextMenu
        {
            get { return _contextMenu; }
            set { _contextMenu = value; }
        }

        public RCBase SelectedNode
        {
            get { return _selectedNode; }
        }
    }

  
}
