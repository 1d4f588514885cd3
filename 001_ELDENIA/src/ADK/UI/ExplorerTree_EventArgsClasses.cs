using System;
using System.Windows.Forms;
using ComCtrlsNet;
using ELDENIA.ADK.UI.RenderClasses;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// Event arguments passed when a key enevt is raised with in the ExplorerTree control.
    /// </summary>
    public class ExplorerTreeKeyEventArgs : KeyEventArgs
    {
        #region - Class Members -

        private ContextMenuEx _contextMenu;
        private RCBase _selectedNode;

        #endregion

        #region - Constructors -
        /// <summary>
        /// Constructor that initialized inernal properties.
        /// </summary>
        /// <param name="SelectedNode">The RCBase that is marked as selected.</param>
        /// <param name="keyData">A Key value that was raised in the event.</param>
        public ExplorerTreeKeyEventArgs(RCBase SelectedNode, Keys keyData)
            : base(keyData)
        {
            _contextMenu = ContextMenu;
            _selectedNode = SelectedNode;
        }
        #endregion

        #region - Properties -

        /// <summary>
        /// Property Definition.
        /// </summary>
        public ContextMenuEx ContextMenu
        {
            get { return _contextMenu; }
            // The setter is the only way a menu gets in, since the constructor takes no menu
            // argument; handlers can assign one here for the control to read after the event
            // returns.
            set { _contextMenu = value; }
        }

        /// <summary>
        /// Property Definition.
        /// </summary>
        public RCBase SelectedNode
        {
            // Read-only, so every handler sees the same node that was selected when the key was
            // pressed.
            get { return _selectedNode; }
        }
        #endregion 
    }

    /// <summary>
    /// Event arguments passed when a drag and drop event is raised with in the ExplorerTree control.
    /// </summary>
    public class ExplorerTreeDragEventArgs : DragEventArgs
    {
        #region - Class Members -

        private RCBase _node;

        #endregion 

        #region - Constructors -

        /// <summary>
        /// Constructor that initialized inernal properties.
        /// </summary>
        /// <param name="node">The RCBase that is marked as selected.</param>
        /// <param name="dataObject">Data being transferred in the drag operation.</param>
        /// <param name="keyState">Current state of the SHIFT, CTRL, and ALT keys.</param>
        /// <param name="x">X coordinate of the mouse pointer, in screen coordinates.</param>
        /// <param name="y">Y coordinate of the mouse pointer, in screen coordinates.</param>
        /// <param name="allowedEffect">Target drop effects allowed by the source.</param>
        /// <param name="effect">Target drop effect in a drag-and-drop operation.</param>
        public ExplorerTreeDragEventArgs(RCBase node, IDataObject dataObject, int keyState, int x, int y, DragDropEffects allowedEffect, DragDropEffects effect) :
            base(dataObject, keyState, x, y, allowedEffect, effect)
        {
            // The base DragEventArgs already keeps the data, key state, screen coordinates and
            // effects; only the tree node is added here.
            _node = node;
        }
        #endregion

        #region - Properties -

        /// <summary>
        /// Property Definition.
        /// </summary>
        public RCBase Node
        {
            // Read-only; the node under the drag is fixed for this event, while Effect on the base
            // class stays writable for the drop result.
            get { return _node; }
        }
        #endregion 
    }

    /// <summary>
    /// Fired when a user initiates a DragDrop operation through the ExplorerTree.
    /// </summary>
    public class ExplorerTreeItemDragEventArgs : EventArgs
    {
        #region - Class Members -
        /// <summary>
        /// Stored values are set once in the constructor and exposed read-only.
        /// </summary>
        private MouseButtons _button;
        private RCBase _item;

        #endregion 

        #region - Constructors -

        /// <summary>
        /// Constructor that initialized inernal properties.
        /// </summary>
        /// <param name="node">The RCBase that is marked as selected.</param>
        /// <param name="mouseButton">Which of the buttons on a mouse were pressed.</param>
        public ExplorerTreeItemDragEventArgs(RCBase node, MouseButtons mouseButton)
        {
            // The button is kept so handlers can tell a left-button drag from a right-button drag
            // before starting a DragDrop operation.
            _button = mouseButton;
            _item = node;
        }
        #endregion

        #region - Properties -

        /// <summary>
        /// Property Definition.
        /// </summary>
        public RCBase Item
        {
            get { return _item; }
        }

        /// <summary>
        /// Property Definition.
        /// </summary>
        public MouseButtons Button
        {
            get { return _button; }
        }
        #endregion 
    }

    /// <summary>
    /// The first event in the DragDrop interface, and OnGetSourceEffects gets the initial effects.
    /// </summary>
    public class ExplorerTreeGetSourceEffectsArgs : EventArgs
    {
        #region - Class Members -

        private RCBase _node;
        private DragDropEffects _sourceEffects;

        #endregion 

        #region - Constructors -

        /// <summary>
        /// Constructor that initialized inernal properties.
        /// </summary>
        /// <param name="node">The RCBase that is marked as selected.</param>
        /// <param name="sourceEffects">The effects of the source.</param>
        public ExplorerTreeGetSourceEffectsArgs(RCBase node, DragDropEffects sourceEffects)
        {
            // The node is kept alongside the effects so handlers can pick effects per item rather
            // than for the whole tree.
            _node = node;
            _sourceEffects = sourceEffects;
        }
        #endregion

        #region - Properties -

        /// <summary>
        /// Property Definition.
        /// </summary>
        public RCBase Node
        {
            get { return _node; }
        }

        /// <summary>
        /// Property Definition.
        /// </summary>
        public DragDropEffects SourceEffects
        {
            get { return _sourceEffects; }
            // Writable so handlers can narrow or widen the effects the source allows. The control
            // reads the value back after the event, so the last handler to assign it wins.
            set { _sourceEffects = value; }
        }
        #endregion 
    }

    /// <summary>
    /// The second part of the TransferData sequence, to transfer the data to the target.
    /// </summary>
    public class ExplorerTreeTransferDataArgs : EventArgs
    {
        #region - Class Members -

        private TransferDataDTArgs _transferDataArgs;
        private RCBase _node;

        #endregion 

        #region - Constructors -

        /// <summary>
        /// Constructor that initialized inernal properties.
        /// </summary>
        /// <param name="node">The RCBase that is marked as selected.</param>
        /// <param name="transferDataArgs">The transferred data arguments.</param>
        public ExplorerTreeTransferDataArgs(RCBase node, TransferDataDTArgs transferDataArgs)
        {
            // The transfer arguments are passed through as given; this class only pairs them with
            // the target node.
            _node = node;
            _transferDataArgs = transferDataArgs;
        }
        #endregion

        #region - Properties -

        /// <summary>
        /// Property Definition.
        /// </summary>
        public RCBase Node
        {
            get { return _node; }
        }

        /// <summary>
        /// Property Definition.
        /// </summary>
        public TransferDataDTArgs TransferDataArgs
        {
            // No setter, but handlers may still change members of the referenced arguments object
            // itself.
            get { return _transferDataArgs; }
        }
        #endregion 
    }

    /// <summary>
    /// Event handler for CreateDataObject.
    /// </summary>
    public class ExplorerTreeCreateDataObjectDataArgs : EventArgs
    {
        #region - Class Members -

        private DragDropEffects _requestedOperation;
        private System.Windows.Forms.DataObject _dataObj;
        private RCBase _node;

        #endregion 

        #region - Constructors -

        /// <summary>
        /// Constructor that initialized inernal properties.
        /// </summary>
        /// <param name="node">The RCBase that is marked as selected.</param>
        /// <param name="requestedOperation">Requested operation associated with drag and drop event.</param>
        /// <param name="dataObj">A Data Object.</param>
        public ExplorerTreeCreateDataObjectDataArgs(RCBase node, DragDropEffects requestedOperation, DataObject dataObj)
        {
            // The node and requested operation are fixed at construction; only the data object may
            // be swapped afterwards.
            _node = node;
            _dataObj = dataObj;
            _requestedOperation = requestedOperation;
        }
        #endregion
        
        #region - Properties -

        /// <summary>
        /// Property Definition.
        /// </summary>
        public RCBase Node
        {
            get { return _node; }
        }

        /// <summary>
        /// Property Definition.
        /// </summary>
        public DragDropEffects RequestedOperation
        {
            // Read-only because the operation is fixed by the drag source; handlers build data to
            // suit it but cannot change it.
            get { return _requestedOperation; }
        }

        /// <summary>
        /// Property Definition.
        /// </summary>
        public DataObject DataObject
        {
            get { return _dataObj; }
            // Writable so a handler can replace the supplied DataObject entirely instead of only
            // adding formats to it; whatever is here after the event is what gets dragged.
            set { _dataObj = value; }
        }
        #endregion 
    }
}
