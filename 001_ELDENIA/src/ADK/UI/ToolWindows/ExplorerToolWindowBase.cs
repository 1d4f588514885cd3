/*
 * Runs an explorer tool window: an ExplorerControl tree of RCBase nodes, each wrapping an object
 * reached through SCReference, with a toolbar that holds one Refresh button. The constructor
 * subscribes to state-service notifications. Tree events from the control go to handlers that
 * insert, delete, rename, drag and drop objects, and those changes are published as
 * DataAccess_ObjectModified and DataAccess_Dirty states, which OnObjectModifiedHandler then
 * applies back to the tree. InitializeTree builds the tree from the root that GetExplorerRoot
 * returns, and RefreshTree rebuilds it while keeping the expanded nodes and the selection. Layout
 * strings save and restore the expanded node IDs and the current node, and the window also answers
 * navigation requests as an INavigationService.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.Navigation;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.Layouts;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.RenderClasses;
using ELDENIA.ADK.UI.Diagnostics;
using ELDENIA.ADK.UI.Editors;
using ELDENIA.ADK.UI.Commands;

namespace ELDENIA.ADK.UI.ToolWindows {
    /// <summary>
    /// Subclasses must supply DataAccessDocumentPort and normally override GetExplorerRoot; with
    /// the default null root, InitializeTree leaves the tree empty and publishes a null current
    /// object.
    /// </summary>
    public abstract class ExplorerToolWindowBase : ToolWindow, INavigationService {
        #region Constants
        /// <summary>
        /// The data class attribute.
        /// </summary>
        protected const string c_dataClassAtt = "dataClass";
        /// <summary>
        /// The ID attribute.
        /// </summary>
        protected const string c_idAtt = "id";
        /// <summary>
        /// The packages tag.
        /// </summary>
        protected const string c_packagesTag = "applicationPackages";
        /// <summary>
        /// The package tag.
        /// </summary>
        protected const string c_packageTag = "package";
        /// <summary>
        /// The main menu tag.
        /// </summary>
        protected const string c_mainMenuTag = "mainMenu";
        /// <summary>
        /// The menu item tag.
        /// </summary>
        protected const string c_menuItemTag = "menuItem";
        /// <summary>
        /// The context menus tag.
        /// </summary>
        protected const string c_contextMenusTag = "contextMenus";
        /// <summary>
        /// The context menu tag.
        /// </summary>
        protected const string c_contextMenuTag = "contextMenu";
        #endregion


        #region Controls and Components
        /// <summary>
        /// The components.
        /// </summary>
        protected System.ComponentModel.Container components;
        /// <summary>
        /// The graphics service.
        /// </summary>
        protected GraphicsServiceProvider _GraphicsService;
        /// <summary>
        /// The explorer control.
        /// </summary>
        protected ExplorerControl _ExplorerCtrl;
        /// <summary>
        /// The explorer toolbar.
        /// </summary>
        protected System.Windows.Forms.ToolBar _explorerToolbar;
        /// <summary>
        /// The icon format.
        /// </summary>
        protected IconDisplayFormat _iconFormat;
        #endregion

        /// <summary>
        /// Gets the document port of the data access.
        /// </summary>
        protected abstract DataAccessPort DataAccessDocumentPort {
            get;
        }

        #region Constructors
        /// <summary>
        /// Explorer ToolWindow error-prone constructor
        /// </summary>
        [Obsolete("This constructor is for Designer purposes only. To instantiate the ExplorerToolWindow use any of other overloads of constructor.", true)]
        public ExplorerToolWindowBase() {
            // Builds only the child controls; the toolbar button, state subscriptions and rename
            // timer that the other constructor sets up are absent here, and Obsolete with true
            // makes any compiled call to this constructor an error.
            this.InitializeComponent();
        }

        /// <summary>
        /// Constructs an ExplorerToolWindow object.
        /// </summary>
        /// <param name="twsp">The ToolWindowsServiceProvider for this Tool Window</param>
        public ExplorerToolWindowBase(ToolWindowsServiceProvider twsp)
            : base(twsp) {
            // InitializeComponent must run before InitializeToolBar, because it creates
            // _explorerToolbar; in the other order the toolbar setup would dereference a null
            // field.
            this.InitializeComponent();

            // InitializeToolBar is virtual and is called from the base constructor, so a subclass
            // override runs before that subclass's own constructor body and must not depend on
            // state that the body sets.
            this.InitializeToolBar();

            // Subscribe State objects of common interest
            CStateServiceProvider stateService = this.GetStateService();

            // Dispose removes these three subscriptions by the same state names, so any
            // subscription added here needs a matching UnsubscribeState call there.
            stateService.SubscribeState(new StateChangeHandler(OnObjectModifiedHandler), "DataAccess_ObjectModified", false);
            stateService.SubscribeState(new StateChangeHandler(OnLastEditorChange), "EditorWindows_LastEditorChange");
            stateService.SubscribeState(new StateChangeHandler(OnFocusedControlChange), "Application_FocusedControl");
            // Each time the window becomes visible, ExplorerToolWindowBase_ToolVisibleChanged
            // publishes the current tree object again.
            ToolVisibleChanged += new EventHandler(ExplorerToolWindowBase_ToolVisibleChanged);

            // Post-rename work (dirty flag, name refresh, re-sorting, update states) is done on a
            // timer tick rather than inside the AfterRenameNode event; the timer carries the node
            // and the RenameInfo to _afterRenameNodeTimer_TickEx.
            this._afterRenameNodeTimer = new TreeNodeTimer();
            // One-millisecond interval: the tick follows as soon as the timer can fire after the
            // rename event returns, and the tick handler stops the timer so it runs once per
            // rename.
            this._afterRenameNodeTimer.Interval = 1;
            this._afterRenameNodeTimer.TickEx += new TreeNodeTimer.TickExEventHandler(_afterRenameNodeTimer_TickEx);
        }
        #endregion

        /// <summary>
        /// Releases resources used by the <see cref="T:System.ComponentModel.Component"/>.
        /// </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing) {
            // Cleanup runs only for explicit disposal; the try block with an empty catch lets
            // base.Dispose run even if a step fails.
            if (disposing) {
                try {
                    if (this.components != null)
                        this.components.Dispose();

                    // GetStateService throws when the state service is no longer registered; the
                    // empty catch absorbs that, and the unsubscriptions are then skipped.
                    CStateServiceProvider stateService = this.GetStateService();

                    stateService.UnsubscribeState(new StateChangeHandler(OnObjectModifiedHandler), "DataAccess_ObjectModified");

                    stateService.UnsubscribeState(new StateChangeHandler(OnLastEditorChange), "EditorWindows_LastEditorChange");
                    stateService.UnsubscribeState(new StateChangeHandler(OnFocusedControlChange), "Application_FocusedControl");

                    // The toolbar's ImageList is the graphics service's list assigned in
                    // InitializeToolBar; clearing it removes the toolbar's reference before the
                    // toolbar is disposed.
                    this._explorerToolbar.ImageList = null;
                }
                catch (Exception) { }
            }
            // Reached whether or not the cleanup above threw.
            base.Dispose(disposing);
        }

        #region Tool Window Members

        /// <summary>
        /// Initializes the language resources.
        /// </summary>
        protected override void InitializeCulture() {
            // Package resources take precedence; only when they cannot supply the texts are keys
            // built from ToolWindowName looked up, for example "Explorer.Caption" and
            // "Explorer.DisplayName" with the default name.
            if (!InitializeCultureFromPackageResources()) {
                this.Caption = this.ResManager.GetString(this.ToolWindowName + ".Caption");
                this.DisplayName = this.ResManager.GetString(this.ToolWindowName + ".DisplayName");
            }
            // Reads the document's edit mode through IsReadOnly; for a read-only document a
            // caption "Explorer" becomes "Explorer (Read-only)", otherwise the format yields
            // "Explorer " with an empty second part.
            this.Caption = String.Format("{0} {1}", this.Caption, (this.IsReadOnly) ? "(Read-only)" : "");
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this._ExplorerCtrl = new ELDENIA.ADK.UI.ExplorerControl();
            this._explorerToolbar = new System.Windows.Forms.ToolBar();
            this.SuspendLayout();
            // 
            // _ExplorerCtrl
            // 
            this._ExplorerCtrl.AllowDrop = true;
            this._ExplorerCtrl.CurrentNode = null;
            this._ExplorerCtrl.CurrentNodeID = null;
            this._ExplorerCtrl.CurrentSCNode = null;
            this._ExplorerCtrl.Dock = System.Windows.Forms.DockStyle.Fill;
            this._ExplorerCtrl.ExpandedNodesIDs = null;
            this._ExplorerCtrl.ExplorerContextMenu = null;
            this._ExplorerCtrl.ImageList = null;
            this._ExplorerCtrl.Location = new System.Drawing.Point(0, 42);
            this._ExplorerCtrl.Name = "_ExplorerCtrl";
            this._ExplorerCtrl.ShowCheckBoxes = false;
            this._ExplorerCtrl.Size = new System.Drawing.Size(200, 406);
            this._ExplorerCtrl.TabIndex = 0;
            this._ExplorerCtrl.ExplorerTreeDragEnter += new ELDENIA.ADK.UI.ExplorerControl.ExplorerTreeDragEventHandler(this._ExplorerCtrl_ExplorerTreeDragEnter);
            this._ExplorerCtrl.ExplorerTreeDragOver += new ELDENIA.ADK.UI.ExplorerControl.ExplorerTreeDragEventHandler(this._ExplorerCtrl_ExplorerTreeDragOver);
            this._ExplorerCtrl.ExplorerTreeKeyDown += new ELDENIA.ADK.UI.ExplorerControl.ExplorerTreeKeyHandler(this._ExplorerCtrl_ExplorerTreeKeyDown);
            this._ExplorerCtrl.ExplorerTreeKeyPress += new System.Windows.Forms.KeyPressEventHandler(this._ExplorerCtrl_ExplorerTreeKeyPress);
            this._ExplorerCtrl.ExplorerTreeBeforeExpandNode += new ELDENIA.ADK.UI.ExplorerControl.ExplorerTreeCancelEventHandler(this._ExplorerCtrl_ExplorerTreeBeforeExpandNode);
            this._ExplorerCtrl.ExplorerTreeBeforeCollapseNode += new ELDENIA.ADK.UI.ExplorerControl.ExplorerTreeCancelEventHandler(this._ExplorerCtrl_ExplorerTreeBeforeCollapseNode);
            this._ExplorerCtrl.ExplorerTreeDoubleClick += new ELDENIA.ADK.UI.ExplorerControl.ExplorerTreeEventHandler(this._ExplorerCtrl_ExplorerTreeDoubleClick);
            this._ExplorerCtrl.ExplorerTreeDragLeave += new System.EventHandler(this._ExplorerCtrl_ExplorerTreeDragLeave);
            this._ExplorerCtrl.ExplorerTreeBeforeContextMenuPopup += new ELDENIA.ADK.UI.ExplorerControl.ExplorerTreeContextMenuHandler(this._ExplorerCtrl_ExplorerTreeBeforeContextMenuPopup);
            this._ExplorerCtrl.ExplorerTreeDragDrop += new ELDENIA.ADK.UI.ExplorerControl.ExplorerTreeDragEventHandler(this._ExplorerCtrl_ExplorerTreeDragDrop);
            this._ExplorerCtrl.ExplorerTreeAfterRenameNode += new ELDENIA.ADK.UI.ExplorerControl.ExplorerTreeEditNodeEventHandler(this._ExplorerCtrl_ExplorerTreeAfterRenameNode);
            this._ExplorerCtrl.ExplorerTreeAfterSelectNode += new ELDENIA.ADK.UI.ExplorerControl.ExplorerTreeActionEventHandler(this._ExplorerCtrl_ExplorerTreeAfterSelectNode);
            this._ExplorerCtrl.ExplorerTreeItemDrag += new ELDENIA.ADK.UI.ExplorerControl.ExplorerTreeItemDragEventHandler(this._ExplorerCtrl_ExplorerTreeItemDrag);
            this._ExplorerCtrl.ExplorerTreeBeforeRenameNode += new ELDENIA.ADK.UI.ExplorerControl.ExplorerTreeEditNodeEventHandler(this._ExplorerCtrl_ExplorerTreeBeforeRenameNode);
            this._ExplorerCtrl.ExplorerTreeGetSourceEffects += new ELDENIA.ADK.UI.ExplorerControl.ExplorerTreeGetSourceEffectsEventHandler(this._ExplorerCtrl_ExplorerTreeGetSourceEffects);
            this._ExplorerCtrl.ExplorerTreeCreateDataObjectEvent += new ELDENIA.ADK.UI.ExplorerControl.ExplorerTreeCreateDataObjectEventHandler(this._ExplorerCtrl_ExplorerTreeCreateDataObjectEvent);
            this._ExplorerCtrl.ExplorerTreeTransferData += new ELDENIA.ADK.UI.ExplorerControl.ExplorerTreeTransferDataEventHandler(this._ExplorerCtrl_ExplorerTreeTransferData);
			this._ExplorerCtrl.ExplorerTreeMouseMove += new ExplorerControl.ExplorerTreeMouseEventHandler(_ExplorerCtrl_ExplorerTreeMouseMove);
			this._ExplorerCtrl.ExplorerTreeMouseLeave += new EventHandler(_ExplorerCtrl_ExplorerTreeMouseLeave);
			
			this._ExplorerCtrl.DisplayRootNode = DisplayRootNode;

            // 
            // _explorerToolbar
            // 
            this._explorerToolbar.Visible = false;
            this._explorerToolbar.DropDownArrows = true;
            this._explorerToolbar.Location = new System.Drawing.Point(0, 0);
            this._explorerToolbar.Name = "_explorerToolbar";
            this._explorerToolbar.ShowToolTips = true;
            this._explorerToolbar.Size = new System.Drawing.Size(200, 42);
            this._explorerToolbar.TabIndex = 1;
            // 
            // this
            // 
            this.Caption = "Explorer";
            this.Controls.Add(this._ExplorerCtrl);
            this.Controls.Add(this._explorerToolbar);
            this.DisplayName = "Explorer";
            this.Name = "ExplorerToolWindowBase";
            this.Size = new System.Drawing.Size(200, 448);
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Yields controls in a fixed order: the base set first, then the explorer control itself,
        /// then the controls the explorer control reports for itself.
        /// </summary>
        protected override IEnumerable<Control> ProvideActiveControlSet() {
            foreach (Control c in base.ProvideActiveControlSet()) {
                yield return c;
            }

            yield return _ExplorerCtrl;

            foreach (Control c in _ExplorerCtrl.ProvideActiveControlSet()) {
                yield return c;
            }
        }

        /// <summary>
        /// Gets the tool window name.
        /// </summary>
        /// <value>The name of the tool window.</value>
        protected virtual string ToolWindowName {
            // Used as the prefix of the resource keys in InitializeCulture, so overriding it
            // changes which caption and display name are loaded.
            get {
                return "Explorer";
            }
        }

        /// <summary>
        /// Read while InitializeComponent runs inside the constructor, so an override must not
        /// depend on subclass constructor state; when true, the before-collapse handler also stops
        /// the root node from collapsing.
        /// </summary>
        protected virtual bool DisplayRootNode {
            get {
                return true;
            }
        }

        #endregion Tool Window Members

        /// <summary>
        /// The object of the selected node, or null when nothing is selected; RefreshTree uses this
        /// pair to restore the selection after a rebuild.
        /// </summary>
        public BCExplorerBase CurrentObject {
            get {
                // No node selected gives null rather than an exception.
                if (this._ExplorerCtrl.CurrentNode == null) {
                    return null;
                }
                else {
                    return this._ExplorerCtrl.CurrentNode.SCReference;
                }
            }
            set {
                // Selection by object is handed to the control's CurrentSCNode.
                this._ExplorerCtrl.CurrentSCNode = value;
            }
        }

        /// <summary>
        /// Selection by ID; layout restore, navigation, transfers and insert selection all move the
        /// selection through this property.
        /// </summary>
        public string CurrentNodeID {
            get {
                return this._ExplorerCtrl.CurrentNodeID;
            }
            set {
                this._ExplorerCtrl.CurrentNodeID = value;
            }
        }

        /// <summary>
        /// Null until the control has a root; GetExplorerLayout, SetExplorerLayout and RefreshTree
        /// check it before touching the tree.
        /// </summary>
        public RCBase RootNode {
            get {
                return this._ExplorerCtrl.RootNode;
            }
        }

        #region Services and Provider Members
        /// <summary>
        /// Gets the graphics service.
        /// </summary>
        /// <value>The graphics service.</value>
        internal GraphicsServiceProvider GraphicsService {
            // Lazy cache: the first read stores the provider, and later reads return the stored
            // one; GetGraphicsService throws when the service is not registered, in which case
            // nothing is cached.
            get {
                if (this._GraphicsService == null) {
                    this._GraphicsService = this.GetGraphicsService();
                }
                return this._GraphicsService;
            }
        }
        #endregion

        #region Event Handlers

        /// <summary>
        /// Insertion flow: read the action parameter from the sender, let the current node insert,
        /// and for a non-empty result mark the document dirty, optionally rebuild the tree, publish
        /// one Insert state per object and log, then expand, select and possibly open an editor.
        /// Any exception is reported through CReports.
        /// </summary>
        protected virtual void InsertObject(object Sender, EventArgs e, bool includingRefresh) {
            try {
                // Stays empty for senders that are neither a MenuItemEx nor a ToolBarButtonEx,
                // such as code that passes this window as the sender.
                string actionParameter = "";
                if (Sender is ComCtrlsNet.MenuItemEx) {
                    actionParameter = ((ComCtrlsNet.MenuItemEx)Sender).ActionParameter;
                }
                else if (Sender is ELDENIA.ADK.UI.ToolBarButtonEx) {
                    actionParameter = ((ELDENIA.ADK.UI.ToolBarButtonEx)Sender).ActionParameter;
                }

                // InsertInfo collects what the node's Insert returns: InsertedList, SelectNodeID
                // and DiagnosticLogItemList are read after the call.
                InsertInfo info = new InsertInfo(null, "", actionParameter);

                RCBase CurNode = this._ExplorerCtrl.CurrentNode;
                if (CurNode != null) {
                    // A false result skips everything below; a true result with a null or empty
                    // InsertedList still expands the current node, applies any SelectNodeID and
                    // may open an editor.
                    if (CurNode.Insert(info)) {
                        object[] objectList = info.InsertedList;
                        // Verify that something is actually returned
                        if (objectList != null && objectList.Length > 0) {
                            // The dirty state is set once for the whole batch, before any Insert
                            // states are published.
                            this.SetStateDataAccess_Dirty();

                            if (includingRefresh) {
                                // Only the protected overload can ask for a rebuild; the public
                                // overload passes false and leaves the tree update to the Insert
                                // states handled in OnObjectModifiedHandler.
                                RefreshTree();
                            }
                            // True means no selection has been chosen yet; it turns false after
                            // the first object, so when Insert leaves SelectNodeID empty and
                            // inserts three objects, the first object's ID becomes SelectNodeID.
                            bool currentSet = true;

                            #region Handle diagnostics details
                            BCBase insertedBC;
                            BCExplorerBase insertedBCE;

                            string message, docName;

                            DiagnosticLogItem di;
                            message = "";

                            foreach (object insertedObject in objectList) {
                                insertedBC = null;

                                // Objects that are not already BCBase are wrapped through
                                // CreateBusinessClass; when that gives null, the object gets no
                                // state and no log line.
                                insertedBC = insertedObject as BCBase;
                                if (insertedBC == null) {
                                    insertedBC = GetDataAccessService().CreateBusinessClass(insertedObject);
                                }
                                if (insertedBC != null) {
                                    // Every wrapped object is announced as an Insert, whatever the
                                    // diagnostic list holds; OnObjectModifiedHandler reacts by
                                    // updating the parent node of BCExplorerBase objects.
                                    this.GetStateService().SetState(new DataAccess_ObjectModified(insertedBC, ModificationType.Insert));
                                    // When Insert supplied its own diagnostic list, both the
                                    // automatic selection and the default log message are skipped,
                                    // and that list is logged after the loop instead.
                                    if (info.DiagnosticLogItemList == null) {
                                        insertedBCE = insertedBC as BCExplorerBase;
                                        if (currentSet) {
                                            if (info.SelectNodeID == null || info.SelectNodeID.Equals("")) {
                                                // Set current to first inserted object
                                                if (insertedBC != null) {
                                                    currentSet = false;
                                                    info.SelectNodeID = insertedBC.ID;
                                                }
                                            }
                                        }
                                        // The resource template is preferred, with a built-in
                                        // English fallback; for example, an UnderlyingData of type
                                        // Foo named Bar in document Doc1 gives: Foo "Bar" WAS
                                        // INSERTED TO DOCUMENT "Doc1".
                                        message = ResourcesServiceProvider.Instance.ApplicationResources.GetString("Explorer.log_ObjInserted");
                                        if (message == null || message == "")
                                            message = "$objecttype$ \"$name$\" WAS INSERTED TO DOCUMENT \"$document$\"";
                                        message = message.Replace("$objecttype$", insertedBC.UnderlyingData.GetType().Name);
                                        message = message.Replace("$name$", (insertedBCE != null) ? insertedBCE.Name : "");

                                        docName = GetDataAccessPort().DocumentName;
                                        message = message.Replace("$document$", (docName != null) ? docName : "<none>");

                                        di = new DiagnosticLogItem(message, DiagSeverity.Information, DiagAudience.Administrator | DiagAudience.Developer);
                                        // One log item per inserted object, written as the loop
                                        // reaches it.
                                        DiagnosticsService.Instance.LogItem(di);
                                    }


                                }
                            }

                            // Log remaining diagnostic details
                            if (info.DiagnosticLogItemList != null) {
                                // Items come from Insert itself and are written in their original
                                // order.
                                if (info.DiagnosticLogItemList.Length > 0) {
                                    foreach (DiagnosticLogItem diLog in info.DiagnosticLogItemList) {
                                        DiagnosticsService.Instance.LogItem(diLog);
                                    }
                                }
                            }

                            #endregion
                        }
                        
                        // Expands whichever node is current at this point, so the new children
                        // become visible; after a refresh that is the node RefreshTree restored.
                        this._ExplorerCtrl.CurrentNode.Expand();

                        // Set current node
                        if (info.SelectNodeID != null && info.SelectNodeID != "") {
                            // Moves the selection to the chosen ID; an ID that is null or empty
                            // leaves the selection as it was.
                            this._ExplorerCtrl.CurrentNodeID = info.SelectNodeID;
                        }

                        // Open editor after insert
                        try {                                    
                            // Reads the user preference as a bool; a failed read, a failed cast or
                            // a failed editor open lands in the empty catch below, so these do not
                            // reach the outer error report.
                            bool  openAfterInsert = (bool)CUserPreferencesService.Instance.GetOptionItem("Environment/Settings/OpenEditorAfterInsert");
                                                         
                            if (openAfterInsert) {
                                //Find the node with the new selected ID
                                RenderClasses.RCBase selectNode = this.GetNode(info.SelectNodeID);

                                //Find the the item in the renderClass                               
                                if (selectNode != null) {
                                    // The editor opens for the node found by SelectNodeID, which
                                    // is the first inserted object unless Insert chose another,
                                    // and only when that object's OpenEditorOnInsert is true.
                                    BCExplorerBase item = selectNode.SCReference;
                                    if (item != null) {
                                        if (item.OpenEditorOnInsert) {
                                        EditorWindowsServiceProvider.Instance.OpenEditor(item);

                                         }
                                    }
                                }
                            }
                        }
                        catch (Exception) {
                        }


                    }
                }
            }
            catch (Exception er) {
                // Failures in the insert itself are reported with this window as the source.
                CReports.ReportError(this, er);
            }
        }
        /// <summary>
        /// Adds new object to the tree.
        /// </summary>
        /// <param name="Sender">The Sender.</param>
        /// <param name="e">The <see cref="T:System.EventArgs"/> instance containing the event data.</param>
        public virtual void InsertObject(object Sender, EventArgs e) {
            // Public entry point for menus and toolbar buttons; it never rebuilds the tree.
            InsertObject(Sender, e, false);
        }

        /// <summary>
        /// Edits the name of the object.
        /// </summary>
        public virtual void EditObjectName() {
            // The order is needed for in-place editing: activate the window, focus the tree,
            // scroll the node into view, then start label editing; the BeforeRenameNode handler
            // can still cancel the edit. With no selection, nothing happens.
            try {
                // Verify object selection
                if (this._ExplorerCtrl.CurrentNode != null) {
                    // Activate the explorer tool window
                    this.ActivateTool(true);
                    // Focus on the navigator tree
                    this._ExplorerCtrl.FocusOnTree();
                    // Make sure that the node is displayed
                    this._ExplorerCtrl.CurrentNode.EnsureVisible();
                    // Begin editing
                    this._ExplorerCtrl.CurrentNode.BeginEdit();
                }
            }
            catch (Exception e) {
                // Errors from activation or editing are reported rather than thrown to the caller.
                CReports.ReportError(this, e);
            }
        }

        /// <summary>
        /// Applies pending editor changes for the node and for every entry of its DescendantsList,
        /// a flat list, so the method does not call itself; a null node is ignored. Drag and Move
        /// transfers call it so the data reflects unsaved edits.
        /// </summary>
        protected void ApplyEditorChangesForNodeRecursive(RenderClasses.RCBase rootNode) {
            if (rootNode != null) {
                // Apply changes of editors for root node object
                foreach (EditorWindow ew in GetEditorWindowsService().EditorWindows.GetEditorsByDataObject(rootNode.SCReference)) {
                    // Every editor bound to the node's object is applied, not just the first.
                    ew.ApplyChanges();
                }
                // Apply changes of editors for sub nodes
                RenderClasses.RCBase[] descendants = rootNode.DescendantsList;
                // A null descendants list means only the node's own editors are applied.
                if (descendants != null) {
                    foreach (RenderClasses.RCBase rcBase in descendants) {
                        if (rcBase != null) {
                            foreach (EditorWindow ew in GetEditorWindowsService().EditorWindows.GetEditorsByDataObject(rcBase.SCReference)) {
                                ew.ApplyChanges();
                            }
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Closes the editors for the node recursive.
        /// </summary>
        /// <param name="rootNode">The root node.</param>
        protected bool CloseEditorsForNodeRecursive(RenderClasses.RCBase rootNode, bool promptWhenModified) {
            // Closes editors for the node and its DescendantsList, stopping at the first editor
            // whose CloseEditor returns false; editors closed before that stay closed, and the
            // result is then false. A null node or a full pass returns true.
            if (rootNode != null) {
                // Close editor for root node object
                foreach (EditorWindow ew in GetEditorWindowsService().EditorWindows.GetEditorsByDataObject(rootNode.SCReference)) {
                    // promptWhenModified is handed unchanged to every editor.
                    if (!ew.CloseEditor(promptWhenModified))
                        return false;
                }
                // Close editors for sub nodes
                RenderClasses.RCBase[] descendants = rootNode.DescendantsList;
                if (descendants != null) {
                    foreach (RenderClasses.RCBase rcBase in descendants) {
                        if (rcBase != null) {
                            foreach (EditorWindow ew in GetEditorWindowsService().EditorWindows.GetEditorsByDataObject(rcBase.SCReference)) {
                                if (!ew.CloseEditor(promptWhenModified))
                                    return false;
                            }
                        }
                    }
                }
            }
            // Reached only when no editor refused to close.
            return true;
        }

        /// <summary>
        /// Determines whether [is editor open for node recursive] [the specified root node].
        /// </summary>
        /// <param name="rootNode">The root node.</param>
        /// <returns>
        /// 	<c>true</c> if [is editor open for node recursive] [the specified root node]; otherwise, <c>false</c>.
        /// </returns>
        protected bool IsEditorOpenForNodeRecursive(RenderClasses.RCBase rootNode) {
            // Returns true at the first editor found for the node or any of its descendants;
            // ItemDrag uses it so a subtree with an open editor cannot be dragged.
            if (rootNode != null) {
                // Check editors for root node object
                EditorWindow[] edtWindows = GetEditorWindowsService().EditorWindows.GetEditorsByDataObject(rootNode.SCReference);
                // A null array is treated the same as an empty one.
                if (edtWindows != null)
                    if (edtWindows.Length > 0)
                        return true;

                // Check editors for sub nodes
                RenderClasses.RCBase[] descendants = rootNode.DescendantsList;
                if (descendants != null) {
                    foreach (RenderClasses.RCBase rcBase in descendants) {
                        if (rcBase != null) {
                            edtWindows = GetEditorWindowsService().EditorWindows.GetEditorsByDataObject(rcBase.SCReference);
                            if (edtWindows != null)
                                if (edtWindows.Length > 0)
                                    return true;
                        }
                    }
                }
            }
            // No node, or no editor anywhere in the subtree.
            return false;
        }

        /// <summary>
        /// Determines whether the current object is read only.
        /// </summary>
        public bool IsReadOnly {
            // Read fresh from the data-access port on every call; it gates deletion, renaming,
            // drop effects and the caption suffix.
            get {
                return GetDataAccessPort().DocumentEditMode == EditMode.ReadOnly;
            }
        }

        /// <summary>
        /// Called when [delete object].
        /// </summary>
        /// <param name="Sender">Sender.</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        /// <param name="includingRefreshTree">if set to <c>true</c> [including refresh tree].</param>
        protected virtual void DeleteObject(object Sender, EventArgs e, bool includingRefreshTree) {
            // Deletes the selected object after validation, closes its subtree's editors, logs,
            // and publishes Delete states for each notified object and Update states for each
            // object in the refresh list; errors are reported through CReports.
            try {
                if (this._ExplorerCtrl.CurrentNode != null) {
                    RenderClasses.RCBase CurNode = this._ExplorerCtrl.CurrentNode;

                    // All four checks must pass: a selected node, an editable document, deletion
                    // enabled for the object, and a true result from DeleteValidation; otherwise
                    // nothing happens and nothing is reported.
                    if (CurNode != null && !IsReadOnly && CurNode.SCReference.IsDeleteEnabled && CurNode.SCReference.DeleteValidation()) {
                        // Close editor for root node object
                        CloseEditorsForNodeRecursive(CurNode, false);

                        // The DeleteInfo carries exactly one object, the selected node's
                        // SCReference.
                        bool isComplexChildDeletion = false;
                        DeleteInfo info = new DeleteInfo(isComplexChildDeletion, null, new BCExplorerBase[] { CurNode.SCReference });

                        #region Add diagnostics details
                        // The log message is composed from the node text and data type before
                        // Delete runs and is handed in through info; it is logged only after a
                        // successful delete, together with whatever the list holds then.
                        string message = "", nodeText = CurNode.Text;

                        message = ResourcesServiceProvider.Instance.ApplicationResources.GetString("Explorer.log_ObjDeleted");
                        if (message == null || message == "")
                            message = "$objecttype$ \"$name$\" IN DOCUMENT \"$document$\" WAS DELETED";
                        // The type name comes from SCReference.Data, for example: Foo "Bar" IN
                        // DOCUMENT "Doc1" WAS DELETED.
                        message = message.Replace("$objecttype$", CurNode.SCReference.Data.GetType().Name);
                        message = message.Replace("$name$", nodeText);

                        string docName = GetDataAccessPort().DocumentName;
                        message = message.Replace("$document$", (docName != null) ? docName : "<none>");

                        DiagnosticLogItem di = new DiagnosticLogItem(message, DiagSeverity.Information, DiagAudience.Administrator | DiagAudience.Developer);
                        info.DiagnosticLogItemList = new DiagnosticLogItem[] { di };
                        #endregion

                        // A false result skips the dirty flag, all states and the log.
                        if (CurNode.SCReference.Delete(info)) {
                            // Delete can set DirtyStatusHandled to take over the dirty flag
                            // itself.
                            if (!info.DirtyStatusHandled) {
                                this.SetStateDataAccess_Dirty();
                            }

                            // Refresh and Delete broadcasts depend on a non-null notification
                            // list; the public overload never refreshes, so the node disappears
                            // through OnObjectModifiedHandler handling the Delete state.
                            if (info.DeleteNotificationList != null) {
                                // Refresh tree
                                if (includingRefreshTree) {
                                    RefreshTree();
                                }
                                // Broadcast delete notifications
                                if (info.DeleteNotificationList.Length > 0) {

                                    foreach (BCExplorerBase deletedBC in info.DeleteNotificationList) {
                                        if (deletedBC != null) {
                                            DataAccess_ObjectModified StDirtyValue = new DataAccess_ObjectModified(deletedBC, ModificationType.Delete);
                                            this.GetStateService().SetState(StDirtyValue);
                                        }
                                    }
                                }
                            }

                            // Objects affected by the delete but still present are announced as
                            // Update so their nodes reload.
                            if (info.RefreshList != null) {
                                foreach (BCExplorerBase node in info.RefreshList) {
                                    if (node != null) {
                                        this.GetStateService().SetState(new DataAccess_ObjectModified(node, ModificationType.Update));
                                    }
                                }
                            }

                            if (info.DiagnosticLogItemList != null) {
                                DiagnosticsService diService = DiagnosticsService.Instance;
                                // The whole list is written in one call.
                                diService.LogItems(info.DiagnosticLogItemList);
                            }
                        }
                    }
                }
            }
            catch (Exception er) {
                CReports.ReportError(this, er);
            }
        }

        /// <summary>
        /// Deletes the current object.
        /// </summary>
        /// <param name="Sender">The Sender.</param>
        /// <param name="e">The <see cref="T:System.EventArgs"/> instance containing the event data.</param>
        public virtual void DeleteObject(object Sender, EventArgs e) {
            // Public entry point used by the Delete key handler and menus; no tree rebuild.
            DeleteObject(Sender, e, false);
        }

        /// <summary>
        /// Null or empty IDs return null without searching; otherwise a depth-first search from the
        /// root.
        /// </summary>
        public RCBase GetNode(string id) {
            if (id != null && id != "") {
                return SearchTreeNodeRecursive(id);
            }
            return null;
        }

        /// <summary>
        /// Updates the current node.
        /// </summary>
        /// <param name="Sender">The Sender.</param>
        /// <param name="e">The <see cref="T:System.EventArgs"/> instance containing the event data.</param>
        [Obsolete("Method is for debug purposes only and will be removed in Release version")]
        public void RefreshCurrentObject(object Sender, EventArgs e) {
            // Re-runs UpdateNode on the selected node only; nothing is published to the state
            // service.
            try {
                if (this._ExplorerCtrl.CurrentNode != null) {
                    this._ExplorerCtrl.CurrentNode.UpdateNode(true, true, true);
                }
            }
            catch (Exception er) {
                // Failures are reported, not thrown.
                CReports.ReportError(this, er);
            }
        }

        #endregion


        #region Initialization
        /// <summary>
        /// Initializes the toolbar.
        /// </summary>
        protected virtual void InitializeToolBar() {
            // The toolbar sizes itself to its button; the designer code starts it hidden, so the
            // Refresh button shows only once something makes the toolbar visible.
            this._explorerToolbar.AutoSize = true;
            this._explorerToolbar.Divider = false;

            // Setup toolbar appearance properties

            this._explorerToolbar.ImageList = this.GetGraphicsService().ImageList;
            // Uses the graphics service's 16-pixel list, the same list InitializeTree uses by
            // default.
            this._explorerToolbar.Appearance = ToolBarAppearance.Flat;

            // Refresh Tree toolbar implementation
            ToolBarButton refreshButton = new ToolBarButton();
            // This tag string must match the case label in _explorerToolbar_ButtonClick exactly,
            // or the click does nothing.
            refreshButton.Tag = "Refresh";
            refreshButton.ToolTipText = "Refresh";
            // The icon is looked up by name in the graphics service's list.
            refreshButton.ImageIndex = this.GetGraphicsService().GetPictureIndex("Refresh");
            // Only this one button is added here.
            this._explorerToolbar.Buttons.Add(refreshButton);

            // Subscribe to toolBar events
            this._explorerToolbar.ButtonClick += new ToolBarButtonClickEventHandler(_explorerToolbar_ButtonClick);
        }

        /// <summary>
        /// Gets the explorer root.
        /// </summary>
        /// <returns></returns>
        protected virtual BCExplorerRootBase GetExplorerRoot() {
            // The null default makes InitializeTree clear the tree, and makes
            // OnFocusedControlChange skip publishing.
            return null;
        }

        /// <summary>
        /// Initializes the tree.
        /// </summary>
        protected virtual void InitializeTree() {
            // The 16-pixel list is the default; formats not handled by the switch below keep it.
            this._ExplorerCtrl.ImageList = this.GetGraphicsService().ImageList;

            CDataAccessServiceProvider dataService = this.GetDataAccessService();
            BCExplorerRootBase root = GetExplorerRoot();

            if (root != null) {
                RCBase renderRoot = null;

                // The root's IconFormat selects both the control's image list and the format
                // passed to the render classes, so the icons and the list always agree.
                _iconFormat = root.IconFormat;

                switch (_iconFormat) {
                    case IconDisplayFormat.ImageList16:
                        this._ExplorerCtrl.ImageList = this.GetGraphicsService().ImageList;
                        break;
                    case IconDisplayFormat.ImageList24:
                        this._ExplorerCtrl.ImageList = this.GetGraphicsService().ImageList24x16;
                        break;
                    case IconDisplayFormat.ImageList32:
                        this._ExplorerCtrl.ImageList = this.GetGraphicsService().ImageList32x16;
                        break;
                }

                try {
                    // Any exception while building the render tree becomes a placeholder root
                    // created from the exception message, so the failure is not thrown out of
                    // InitializeTree.
                    renderRoot = root.GetRenderClass(this, _iconFormat, false);
                }
                catch (Exception ex) {
                    renderRoot = RCBase.CreateEmpty(ex.Message, _iconFormat, this);
                }

                if (renderRoot != null) {
                    this._ExplorerCtrl.ReinitializeExplorer(renderRoot);
                }
                else {
                    // A null render root clears the tree and publishes a null current object with
                    // both flags forced true.
                    this._ExplorerCtrl.ReinitializeExplorer(null);
                    this.SetStateExplorer_CurrentObject(null, true, true);
                }

            }
            // default tree initialization
            else {
                this._ExplorerCtrl.ReinitializeExplorer(null);
                this.SetStateExplorer_CurrentObject(null, true, true);
            }
            
            // Runs last so the caption's read-only suffix reflects the document just loaded.
            InitializeCulture();
        }


        /// <summary>
        /// Gets the explorer layout.
        /// </summary>
        /// <returns></returns>
        internal virtual string GetExplorerLayout() {
            // The layout string is the expanded node IDs joined by ';', then ':' and the current
            // node ID; for example, expanded A and B with current C give "A;B:C". A root that is
            // not BCExplorerRootBase, or a null expanded list, gives "".
            if (RootNode != null) {
                BCExplorerRootBase root = RootNode.SCReference as BCExplorerRootBase;
                if (root != null) {
                    string[] list = this._ExplorerCtrl.ExpandedNodesIDs;
                    string result = "";

                    if (list != null) {
                        result = string.Join(";", list);
                        // A null current ID still appends the colon, giving "A;B:".
                        result = result + ":" + CurrentNodeID;
                    }
                    return result;
                }
            }
            return "";
        }

        /// <summary>
        /// Set during a data-state restore to record whether SetExplorerLayout applied a layout;
        /// BeforeRestoreDataState clears it, and AfterRestoreDataState uses the startup expansion
        /// when it is still false.
        /// </summary>
        private bool _isDataStateSet;

        protected override bool BeforeRestoreDataState() {
            // Cleared at the start of each restore so a layout from an earlier restore does not
            // count.
            _isDataStateSet = false;
            return true;
        }

        protected override void AfterRestoreDataState() {
            if (!_isDataStateSet) { // sets expanded nodes if no node id was specified in restored layout
                // Default expansion used when no saved layout was applied, for example when the
                // saved string was empty.
                _ExplorerCtrl.SetStartupExpandedNodes();
                // Marks the restore as handled so the fallback runs at most once per cycle.
                _isDataStateSet = true;
            }
        }


        /// <summary>
        /// Sets the explorer layout.
        /// </summary>
        /// <param name="strList">The STR list.</param>
        internal virtual void SetExplorerLayout(string strList) {
            // Reverses GetExplorerLayout: "A;B:C" gives ExpandedNodesIDs A and B and current node
            // C, while "A;B" with no colon sets only the expanded nodes. A null or empty string
            // changes nothing and leaves _isDataStateSet false.
            if (RootNode != null) {
                BCExplorerRootBase root = RootNode.SCReference as BCExplorerRootBase;
                if (root != null) {
                    if (!string.IsNullOrEmpty(strList)) {
                        // Only the first two colon-separated parts are used.
                        string[] list = strList.Split(':');
                        if (list != null) {
                            if (list.Length > 0)
                                this._ExplorerCtrl.ExpandedNodesIDs = list[0].Split(';');
                            if (list.Length > 1)
                                this.CurrentNodeID = list[1];
                            // always ensure root visible
                            RootNode.EnsureVisible();
                            // The restored selection is published with both flags forced true.
                            this.SetStateExplorer_CurrentObject(CurrentObject, true, true);
                        }
                        else {
                            this.CurrentNodeID = RootNode.ID;
                            this.SetStateExplorer_CurrentObject(CurrentObject, true, true);
                        }
                        // Tells AfterRestoreDataState that a layout was applied, so the startup
                        // expansion is skipped.
                        _isDataStateSet = true;
                    }
                }
            }
        }

	    /// <summary>
	    /// Exactly one persistent layout entry, wrapping this window.
	    /// </summary>
	    protected override IEnumerable<ControlLayout> ProvidePersistentDataState() {
            yield return new ExplorerLayout(this);
        }

        /// <summary>
        /// Called by OnDocumentLoadedHandler when the document-loaded state becomes false.
        /// </summary>
        private void ReleaseExplorer() {
            this._ExplorerCtrl.ReleaseExplorer();
        }

        #endregion

        #region Tree Search

        /// <summary>
        /// The object and ID overloads all end in the string overload that takes a start node;
        /// without a root they return null.
        /// </summary>
        protected RCBase SearchTreeNodeRecursive(BCExplorerBase SearchedNode) {
            RCBase rootNode = this._ExplorerCtrl.RootNode;
            if (rootNode != null) {
                return SearchTreeNodeRecursive(SearchedNode, rootNode);
            }
            return null;
        }

        protected RCBase SearchTreeNodeRecursive(string SearchedNodeID) {
            RCBase rootNode = this._ExplorerCtrl.RootNode;
            if (rootNode != null) {
                return SearchTreeNodeRecursive(SearchedNodeID, rootNode);
            }
            return null;
        }

        protected RCBase SearchTreeNodeRecursive(BCExplorerBase SearchedNode, RCBase RootNode) {
            // A null object gives null before its ID is read.
            if (SearchedNode == null)
                return null;
            return SearchTreeNodeRecursive(SearchedNode.ID, RootNode);
        }

        /// <summary>
        /// Pre-order depth-first search by SCReference.ID; for a root R with children A (holding
        /// A1) and B, a search for B visits R, A, A1 and then B. With duplicate IDs, the first
        /// match in that order wins.
        /// </summary>
        protected RCBase SearchTreeNodeRecursive(string SearchedNodeID, RCBase rootNode) {
            RCBase result = null;
            // Plain string equality, so the match is case-sensitive.
            if (rootNode.SCReference.ID == SearchedNodeID) {
                return rootNode;
            }
            else {
                foreach (RCBase node in rootNode.Nodes) {
                    result = SearchTreeNodeRecursive(SearchedNodeID, node);
                    if (result != null) {
                        // Stops at the first match in any subtree.
                        break;
                    }
                }
            }
            return result;
        }
        #endregion

        #region State_Actions
        /// <summary>
        /// Sets the state Explorer_CurrentObject.
        /// </summary>
        /// <param name="scCurrentObject">The current object state data value.</param>
        protected virtual void SetStateExplorer_CurrentObject(BCBase scCurrentObject) {
            // Calls the full overload with both flags false; the overload with three parameters is
            // empty here, so publishing depends on a subclass override.
            SetStateExplorer_CurrentObject(scCurrentObject, false, false);
        }

        /// <summary>
        /// Sets the state Explorer_CurrentObject.
        /// </summary>
        /// <param name="scCurrentObject">The current object state data value.</param>
        /// <param name="noFocusRestrictions">if set to <c>true</c> [no focus restrictions].</param>
        protected virtual void SetStateExplorer_CurrentObject(BCBase scCurrentObject, bool noFocusRestrictions, bool forceSetState) {
        }

        
        /// <summary>
        /// Sets the state DataAccess_Dirty.
        /// </summary>
        protected virtual void SetStateDataAccess_Dirty() {
            // Publishes DataAccess_Dirty(true) only when no dirty state exists yet or the current
            // one is false, so repeated changes do not republish an unchanged flag.
            CStateServiceProvider stService = this.GetStateService();
            DataAccess_Dirty stDirty = stService.GetState(typeof(DataAccess_Dirty)) as DataAccess_Dirty;
            if (stDirty != null) {
                if (!stDirty.Value) {
                    stService.SetState(new DataAccess_Dirty(true));
                }
            }
            else {
                stService.SetState(new DataAccess_Dirty(true));
            }
        }

        /// <summary>
        /// Every read of the document name, edit mode and package ID in this class goes through
        /// this virtual method.
        /// </summary>
        protected virtual DataAccessPort GetDataAccessPort() {
            return this.GetDataAccessService().DocumentPort;
        }

        #endregion

        #region Various Event Handlers
        /// <summary>
        /// The node's own selection hook runs first, then the new current object is published
        /// without forcing.
        /// </summary>
        private void _ExplorerCtrl_ExplorerTreeAfterSelectNode(object sender, ExplorerNodeActionEventArgs e) {
            e.Node.InvokeOnSelected();
            SetStateExplorer_CurrentObject(CurrentObject, false, false);
        }

        /// <summary>
        /// Handles the ExplorerTreeKeyDown event of the _ExplorerCtrl control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="ELDENIA.ADK.UI.ExplorerTreeKeyEventArgs"/> instance containing the event data.</param>
        private void _ExplorerCtrl_ExplorerTreeKeyDown(object sender, ExplorerTreeKeyEventArgs e) {
            // The single-key commands apply only when Ctrl, Alt and Shift are all released.
            if ((e.Modifiers & (Keys.Control | Keys.Alt | Keys.Shift)) == 0) {
                switch (e.KeyData) {
                    // The Enter key activates Open command
                    case Keys.Enter:
                        // Enter runs the application's Open command with this window as the
                        // sender.
                        this.GetApplicationService().Open(this, EventArgs.Empty);
                        e.Handled = true;
                        break;

                    // The Delete key activates Delete command
                    case Keys.Delete:
                        // These checks repeat DeleteObject's own, so Delete is marked handled only
                        // when a delete can actually happen and otherwise passes on.
                        if (this.CurrentObject != null && this.CurrentObject.IsDeleteEnabled && !IsReadOnly) {
                            this.DeleteObject(this, EventArgs.Empty);
                            e.Handled = true;
                        }
                        break;

                    // The F2 key activates object rename
                    case Keys.F2:

                        if (this._ExplorerCtrl != null && this._ExplorerCtrl.CurrentNode != null) {
                            this._ExplorerCtrl.CurrentNode.BeginEdit();
                        }
                        // F2 is marked handled even with no selected node.
                        e.Handled = true;
                        break;

                    // The F5 key does tree refresh
                    case Keys.F5:

                        //Just refresh the Tree ... 
                        RefreshTree();
                        e.Handled = true;
                        break;

                    default:
                        break;
                }
            }
            // Ctrl+Alt with or without Shift; the node dump is active only when the Debug command
            // is set.
            if ((e.Modifiers & (Keys.Control | Keys.Alt)) == (Keys.Control | Keys.Alt)) {
                if (!ApplicationCommands.Debug.IsEmpty) {
                    switch (e.KeyCode) {
                        // The Ctrl-Alt-I key combination shows up the info
                        case Keys.I:
                            MessageBox.Show(this._ExplorerCtrl.CurrentNode.ToString());
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Handles the ExplorerTreeKeyPress event of the _ExplorerCtrl control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Forms.KeyPressEventArgs"/> instance containing the event data.</param>
        private void _ExplorerCtrl_ExplorerTreeKeyPress(object sender, KeyPressEventArgs e) {
            // Swallows the carriage-return character that Enter produces, since KeyDown has
            // already turned Enter into Open.
            if (e.KeyChar == '\r') {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Handles the ExplorerTreeDoubleClick event of the _ExplorerCtrl control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="ELDENIA.ADK.UI.ExplorerNodeEventArgs"/> instance containing the event data.</param>
        private void _ExplorerCtrl_ExplorerTreeDoubleClick(object sender, ExplorerNodeEventArgs e) {
            // Re-entry guard: a double-click event that arrives while InvokeOnDoubleClick is still
            // running is ignored, and finally resets the flag even when the handler throws.
            if (!_doubleClickHandling) {
                try {
                    _doubleClickHandling = true;
                    e.Node.InvokeOnDoubleClick(sender);
                }
                finally {
                    _doubleClickHandling = false;
                }
            }
        }

	internal virtual void _ExplorerCtrl_ExplorerTreeBeforeContextMenuPopup(object sender, ExplorerTreeContextMenuEventArgs e) {
        try {
            SetStateExplorer_CurrentObject(e.SelectedNode.SCReference);

            string dataClass = e.SelectedNode.SCReference.Data.GetType().FullName;
            string packageId = this.GetDataAccessPort().DocumentPackageID;

            string pathTemplate = "//{0}/{1}[@{2}='{3}']/{4}/{5}[@{6}='{7}']";
            string path = string.Format(pathTemplate,
                c_packagesTag,
                c_packageTag, c_idAtt, packageId,
                c_contextMenusTag,
                c_contextMenuTag, c_dataClassAtt, dataClass);

            // The registry node found by the path becomes the menu through MenuServiceProvider.
            CRegistryNode registryNode = this.GetRegistryService().SelectSingleNode(path);

            e.ContextMenu = Services.MenuServiceProvider.ContextMenuFromRegistryNode(registryNode);
        }
        catch (Exception er) {
            // Unlike the other handlers, the error is reported without this window as the source.
            CReports.ReportError(er);
        }
    }

        private void _ExplorerCtrl_ExplorerTreeBeforeRenameNode(object sender, ExplorerNodeRenameEventArgs e) {
            // Label editing is refused for nodes that do not allow renaming and for read-only
            // documents.
            e.Cancel = !e.Node.IsRenameEnabled || IsReadOnly;
        }

        /// <summary>
        /// True only while Rename runs; OnObjectModifiedHandler skips updating the current node
        /// while it is set.
        /// </summary>
        private bool _renameInProgress = false;

        /// <summary>
        /// Override hook; returning false skips the rename for this edit.
        /// </summary>
        internal virtual bool BeforeRenameObject(ExplorerNodeRenameEventArgs e) {
            _renameInProgress = true;
            return true;
        }

        /// <summary>
        /// Runs in a finally block, so the flag is cleared even when Rename throws.
        /// </summary>
        internal virtual void AfterRenameObject(ExplorerNodeRenameEventArgs e) {
            _renameInProgress = false;
        }

        /// <summary>
        /// Handles the ExplorerTreeAfterRenameNode event of the _ExplorerCtrl control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="ELDENIA.ADK.UI.ExplorerNodeRenameEventArgs"/> instance containing the event data.</param>
        private void _ExplorerCtrl_ExplorerTreeAfterRenameNode(object sender, ExplorerNodeRenameEventArgs e) {
            // A null label or an unchanged text does nothing.
            if (e.NewLabel != null) {
                if (e.Node.Text != e.NewLabel) {
                    if (BeforeRenameObject(e)) {
                        try {
                            string newName = e.NewLabel;
                            bool isComplexChildRename = false;
                            RenameInfo info = new RenameInfo(
                              newName, // New name
                              isComplexChildRename, // IsComplexChildRename
                              new BCExplorerBase[] { e.Node.SCReference } // Array of object to rename
                            );
                            // On success the follow-up work is queued on the timer; on failure the
                            // edit is cancelled and reopened so the user can change the name.
                            if (e.Node.SCReference.Rename(info)) {
                                // The timer carries the node and info to its TickEx handler
                                // through e.Node and e.Info.
                                _afterRenameNodeTimer.TreeNode = e.Node;
                                _afterRenameNodeTimer.Info = info;

                                _afterRenameNodeTimer.Start();
                            }
                            else {
                                e.Cancel = true;
                                e.Node.BeginEdit();
                            }
                        }
                        finally {
                            AfterRenameObject(e);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Stopped first so each rename produces one tick; the tick then marks the document dirty
        /// unless Rename did, refreshes the name, re-sorts the siblings, reselects the node and
        /// publishes Name updates.
        /// </summary>
        private void _afterRenameNodeTimer_TickEx(object sender, ExplorerNodeEventArgs e) {
            _afterRenameNodeTimer.Stop();

            RenameInfo info = e.Info as RenameInfo;

            RCBase node = e.Node;
            if (node != null && node.SCReference != null && info != null) {
                if (!info.DirtyStatusHandled) {
                    SetStateDataAccess_Dirty();
                }

                node.RefreshName();
                // Only a non-root node has an RCBase parent to re-sort.
                if (node.Parent is RCBase) {
                    ((RCBase)node.Parent).SortChildren();
                }

                // Reselects the renamed node, whose position may have moved after sorting, and
                // scrolls it into view.
                this._ExplorerCtrl.CurrentNode = node;
                this._ExplorerCtrl.CurrentNode.EnsureVisible();

                if (info.UpdateList != null) {
                    if (info.UpdateList.Length > 0) {
                        CStateServiceProvider stateService = GetStateService();

                        DataAccess_ObjectModified state;
                        foreach (BCExplorerBase bc in info.UpdateList) {
                            state = new DataAccess_ObjectModified(bc, ModificationType.Update);
                            // Each listed object is announced as an Update with ChangedProperty
                            // set to "Name".
                            state.ChangedProperty = "Name";
                            stateService.SetState(state);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Handles the ExplorerTreeBeforeExpandNode event of the _ExplorerCtrl control.
        /// </summary>
        /// <param name="sender" >The source of the event.</param>
        /// <param name="e">The <see cref="ELDENIA.ADK.UI.ExplorerNodeCancelEventArgs"/> instance containing the event data.</param>
        private void _ExplorerCtrl_ExplorerTreeBeforeExpandNode(object sender, ExplorerNodeCancelEventArgs e) {
        }

        /// <summary>
        /// Handles the ExplorerTreeBeforeCollapseNode event of the _ExplorerCtrl control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="ELDENIA.ADK.UI.ExplorerNodeCancelEventArgs"/> instance containing the event data.</param>
        private void _ExplorerCtrl_ExplorerTreeBeforeCollapseNode(object sender, ExplorerNodeCancelEventArgs e) {
            // A displayed root node cannot be collapsed.
            if (e.Node.Parent == null && DisplayRootNode) {
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Handles the ExplorerTreeItemDrag event of the _ExplorerCtrl control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="ELDENIA.ADK.UI.ExplorerTreeItemDragEventArgs"/> instance containing the event data.</param>
        private void _ExplorerCtrl_ExplorerTreeItemDrag(object sender, ExplorerTreeItemDragEventArgs e) {
            // A drag starts only with the left button, when no editor is open anywhere in the
            // dragged subtree, and when the source allows some effect.
            if (e.Item != null && (e.Button & MouseButtons.Left) == MouseButtons.Left && !IsEditorOpenForNodeRecursive(e.Item)) {
                DragDropEffects sourceEffects = GetSourceEffects(e.Item.SCReference);
                if (sourceEffects != DragDropEffects.None) {
                    // The data object is built with Copy as the requested operation, while
                    // DoDragDrop is given the source's own allowed effects.
                    DataObject dataObject = CreateDataObject(e.Item, DragDropEffects.Copy);
                    if (dataObject != null) {
                        this.DoDragDrop(dataObject, sourceEffects);
                    }
                }
            }
        }

        /// <summary>
        /// Handles the ExplorerTreeDragOver event of the _ExplorerCtrl control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="ELDENIA.ADK.UI.ExplorerTreeDragEventArgs"/> instance containing the event data.</param>
        private void _ExplorerCtrl_ExplorerTreeDragOver(object sender, ExplorerTreeDragEventArgs e) {
            // The effect is recomputed only when the hovered node or the key state changes;
            // otherwise this handler does not assign e.Effect.
            if (e.Node != null) {
                if (this._prevDragOverNode != e.Node || this._prevKeyState != e.KeyState) {

                    this._prevDragOverNode = e.Node;
                    this._prevKeyState = e.KeyState;

                    IDataTargetItem target = e.Node.SCReference as IDataTargetItem;
                    if (target != null) {
                        DragDropEffects targetEffects = target.GetTargetEffects(e.Data);
                        // Read-only documents accept no drop, whatever the target offers.
                        if (IsReadOnly) {
                            e.Effect = DragDropEffects.None;
                        }
                        else {
                            // Combines the allowed effects, the target's effects and the key state
                            // through DtoHelper.
                            e.Effect = DtoHelper.GetResultEffect(e.AllowedEffect, targetEffects, e.KeyState);
                        }
                    }
                    else {
                        // Nodes whose object is not an IDataTargetItem accept nothing.
                        e.Effect = DragDropEffects.None;
                    }
                }
            }
            else {
                // Clearing the cached node makes the next node recompute its effect.
                this._prevDragOverNode = null;
                e.Effect = DragDropEffects.None;
            }
        }

        /// <summary>
        /// Handles the ExplorerTreeDragDrop event of the _ExplorerCtrl control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="ELDENIA.ADK.UI.ExplorerTreeDragEventArgs"/> instance containing the event data.</param>
        private void _ExplorerCtrl_ExplorerTreeDragDrop(object sender, ExplorerTreeDragEventArgs e) {
            // The effect is computed again from the current key state rather than taken from the
            // DragOver cache.
            if (e.Node != null) {
                IDataTargetItem target = e.Node.SCReference as IDataTargetItem;
                if (target != null) {
                    DragDropEffects targetEffects = target.GetTargetEffects(e.Data);
                    DragDropEffects transferType = DtoHelper.GetResultEffect(e.AllowedEffect, targetEffects, e.KeyState);
                    TransferDataDTArgs dtArgs = new TransferDataDTArgs(e.Data, transferType);

                
                    // Dropped data goes through the same TransferData path as control-initiated
                    // transfers.
                    this.TransferData(target, dtArgs);
                }
            }
        }

        /// <summary>
        /// Transfer flow: for a Move, apply editor changes of the dragged items found in this tree;
        /// then let the target transfer, publish Update states and the dirty flag for the returned
        /// objects, log, and either select the returned object or expand the target.
        /// </summary>
        protected virtual void TransferData(IDataTargetItem targetItem, TransferDataDTArgs dtArgs) {
            if (targetItem != null) {
                // If this is a Move transfer from the explorer tree, apply editor changes for dragged items.
                if (dtArgs.TransferType == DragDropEffects.Move) {

                    // Items whose DataID has no node in this tree are skipped.
                    DataItem[] dataItems = DtoHelper.DataItemsFromDataObject(dtArgs.Data);
                    if ((dataItems != null) && (dataItems.Length > 0)) {
                        foreach (DataItem dataItem in dataItems) {
                            RCBase Node = this.SearchTreeNodeRecursive(dataItem.DataID);
                            if (Node != null) {
                                ApplyEditorChangesForNodeRecursive(Node);                                
                            }
                        }
                    }                   
                }

                // The target fills dtArgs with ObjectsToUpdate, DiagnosticLogItemList and
                // ObjectToSelect, which are read below.
                targetItem.TransferData(dtArgs);

                // Set dirty state
                if (dtArgs.ObjectsToUpdate != null && dtArgs.ObjectsToUpdate.Length > 0) {
                    // Objects that are not already BCExplorerBase are wrapped; those that cannot
                    // be wrapped get no state.
                    foreach (Object obj in dtArgs.ObjectsToUpdate) {
                        BCExplorerBase bc = obj as BCExplorerBase;
                        if (bc == null)
                            bc = GetDataAccessService().CreateBusinessClass(obj) as BCExplorerBase;

                        if (bc != null) {
                            this.GetStateService().SetState(new DataAccess_ObjectModified(bc, ModificationType.Update));
                        }
                    }
                    // Set once after the loop, and only when some object was returned.
                    SetStateDataAccess_Dirty();
                }

                // Log diagnostic details
                if (dtArgs.DiagnosticLogItemList != null) {
                    if (dtArgs.DiagnosticLogItemList.Length > 0) {
                        foreach (DiagnosticLogItem diLog in dtArgs.DiagnosticLogItemList) {
                                DiagnosticsService.Instance.LogItem(diLog);
                        }
                    }
                }

                // Select object
                if (dtArgs.ObjectToSelect != null) {
                    // The ID comes from an IMember first, then from a BCExplorerBase; an empty ID
                    // changes no selection.
                    string id = "";

                    ELDENIA.DataStore.Engine.IMember m = dtArgs.ObjectToSelect as ELDENIA.DataStore.Engine.IMember;
                    if (m != null) {
                        id = m.ID;
                    }
                    else if (dtArgs.ObjectToSelect is BCExplorerBase) {
                        id = ((BCExplorerBase)dtArgs.ObjectToSelect).ID;
                    }

                    if (id != null && id != "") {
                        this.CurrentNodeID = id;
                    }
                }
                else if (targetItem is BCExplorerBase) {
                    // With nothing to select, the target node is expanded so the transferred items
                    // are visible.
                    RCBase tarNode = this.SearchTreeNodeRecursive((BCExplorerBase)targetItem);
                    if (tarNode != null) {
                        tarNode.Expand();
                    }
                }

            }
        }

        /// <summary>
        /// Unsaved editor changes in the subtree are applied before the data is captured;
        /// IDataSourceControl is checked before IDataSourceItem, and other objects give null.
        /// </summary>
        private System.Windows.Forms.DataObject CreateDataObject(RCBase node, DragDropEffects requestedOperation) {
            DataObject result = null;

            if (node != null) {
                ApplyEditorChangesForNodeRecursive(node);

                if (node.SCReference is IDataSourceControl) {
                    result = ((IDataSourceControl)node.SCReference).CreateDataObject(requestedOperation);
                }
                else if (node.SCReference is IDataSourceItem) {
                    IDataSourceItem[] onlyWrapItem = new IDataSourceItem[] { (IDataSourceItem)node.SCReference };
                    // A single item is wrapped in a one-element array for DtoHelper.
                    result = DtoHelper.CreateDataObject(onlyWrapItem);
                    if (result != null) {
                        // The node's FullPath string is added to the same data object, under the
                        // format DataObject infers from a string.
                        result.SetData(node.FullPath);
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Same precedence as CreateDataObject; any other object gives None, which blocks dragging.
        /// </summary>
        private DragDropEffects GetSourceEffects(BCExplorerBase reference) {
            if (reference is IDataSourceControl) {
                return ((IDataSourceControl)reference).GetSourceEffects();
            }
            else if (reference is IDataSourceItem) {
                return ((IDataSourceItem)reference).GetSourceEffects();
            }
            return DragDropEffects.None;
        }

        private void _ExplorerCtrl_ExplorerTreeGetSourceEffects(object sender, ExplorerTreeGetSourceEffectsArgs e) {
            // Unanswerable queries leave e.SourceEffects as the control set it.
            if (e != null && e.Node != null && e.Node.SCReference != null) {
                e.SourceEffects = this.GetSourceEffects(e.Node.SCReference);
            }
        }

        /// <summary>
        /// Resetting the cache makes the first DragOver of a new drag compute its effect.
        /// </summary>
        private void _ExplorerCtrl_ExplorerTreeDragEnter(object sender, ExplorerTreeDragEventArgs e) {
            this._prevDragOverNode = null;
            this._prevKeyState = 0;
        }

        /// <summary>
        /// Same reset as on enter, so a later drag into the tree starts fresh.
        /// </summary>
        private void _ExplorerCtrl_ExplorerTreeDragLeave(object sender, EventArgs e) {
            this._prevDragOverNode = null;
            this._prevKeyState = 0;
        }

        /// <summary>
        /// Key state and node from the last DragOver that computed an effect.
        /// </summary>
        private int _prevKeyState;
        private RCBase _prevDragOverNode;
        private TreeNodeTimer _afterRenameNodeTimer;
        /// <summary>
        /// Re-entry guard for double-click handling, visible to subclasses.
        /// </summary>
        protected bool _doubleClickHandling;
        #endregion

        #region State Change Handlers
        /// <summary>
        /// Only a change to visible republishes; hiding publishes nothing.
        /// </summary>
        private void ExplorerToolWindowBase_ToolVisibleChanged(object sender, EventArgs e) {
            if (this.IsToolVisible) {
                this.SetStateExplorer_CurrentObject(this.CurrentObject);
            }
        }

        /// <summary>
        /// Only StateBoolean values are acted on: true builds the tree and false releases it; other
        /// state types are ignored.
        /// </summary>
        protected virtual void OnDocumentLoadedHandler(StateBase State) {
            try {
                StateBoolean st = State as StateBoolean;
                if (st != null) {
                    if (st.Value) {
                        InitializeTree();
                    }
                    else {
                        ReleaseExplorer();
                    }
                }
            }
            catch (Exception er) {
                CReports.ReportError(this, er);
            }
        }

        /// <summary>
        /// Applies published changes to this tree by object ID, ignoring states whose value is
        /// missing or not BCExplorerBase; IDs with no node here are skipped.
        /// </summary>
        protected void OnObjectModifiedHandler(StateBase State) {
            try {
                DataAccess_ObjectModified objectModified = State as DataAccess_ObjectModified;
                if (objectModified == null)
                    return;

                if (objectModified.Value == null)
                    return;

                if (!(objectModified.Value is BCExplorerBase))
                    return;

                switch (objectModified.Type) {
                    case ModificationType.Delete:
                        // Delete removes the node, if this tree has one for the ID.
                        RenderClasses.RCBase CurNode = this._ExplorerCtrl.GetNodeByID(objectModified.Value.ID);
                        if (CurNode != null) {
                            CurNode.Remove();
                        }
                        break;
                    case ModificationType.Insert:
                        BCExplorerBase bc = objectModified.Value as BCExplorerBase;
                        // Insert reloads the parent's node, found through ParentData, rather than
                        // adding a node directly.
                        if (bc != null && bc.ParentData != null) {
                            RenderClasses.RCBase pnode = this._ExplorerCtrl.GetNodeByID(bc.ParentData.ID);
                            if (pnode != null) {
                                pnode.UpdateNode(true, true, false);
                            }
                        }
                        break;
                    case ModificationType.Rename:
                    case ModificationType.Update:
                        RenderClasses.RCBase renderNode = this._ExplorerCtrl.GetNodeByID(objectModified.Value.ID);
                        if (renderNode != null) {

                            bool current = false;
                            string currentId = this.CurrentNodeID;
                            // While a rename is in progress, updates for the current node are
                            // skipped so the node being renamed is left alone.
                            if (renderNode.ID == currentId) {
                                if (_renameInProgress) 
                                    break;                                
                                current = true;
                            }

                            // Update refreshes the data and descendants, while Rename refreshes
                            // only the name.
                            renderNode.UpdateNode(
                              objectModified.Type == ModificationType.Update, // DataObject_refresh
                              objectModified.Type != ModificationType.Update, // DataObject_refreshName
                              objectModified.Type == ModificationType.Update, // Descendants_refresh
                              false // Children_refresh
                            );

                            // The saved current ID is assigned back after the update so the
                            // selection stays on the same ID.
                            this.CurrentNodeID = currentId;
                            // The current object is republished only when the updated node was the
                            // selected one.
                            if (current) {
                                this.SetStateExplorer_CurrentObject(this.CurrentObject);
                            }
                        }
                        break;
                    case ModificationType.Update_Descendants:
                        RenderClasses.RCBase updDescendantsNode = this._ExplorerCtrl.GetNodeByID(objectModified.Value.ID);
                        if (updDescendantsNode != null) {
                            // Skipped only when the node is current and a rename is in progress;
                            // otherwise the parent, taken from ParentData or the tree parent, is
                            // refreshed with data and descendants.
                            if (updDescendantsNode.ID != this.CurrentNodeID || !_renameInProgress) {
                                RenderClasses.RCBase parentNode = null;
                                BCExplorerBase updDescendantsBC = objectModified.Value as BCExplorerBase;
                                if (updDescendantsBC != null && updDescendantsBC.ParentData != null) {
                                    parentNode = this._ExplorerCtrl.GetNodeByID(updDescendantsBC.ParentData.ID);
                                }
                                else {
                                    parentNode = (RenderClasses.RCBase)updDescendantsNode.Parent;
                                }
                                if (parentNode != null) {
                                    parentNode.UpdateNode(
                                      true, // DataObject_refresh
                                      false, // DataObject_refreshName
                                      true, // Descendants_refresh
                                      false // Children_refresh
                                    );
                                }
                            }
                        }
                        break;
                    default:
                        break;
                }
            }
            catch (Exception er) {
                CReports.ReportError(this, er);
            }
        }

        /// <summary>
        /// Moves the selection to the ID of the Application_CurrentObject state when it differs.
        /// </summary>
        protected virtual void OnCurrentObjectChangedHandler(StateBase State) {
            Application_CurrentObject wrongCurrentObject =
              State as Application_CurrentObject;
            if ((wrongCurrentObject != null) &&
                (wrongCurrentObject.Value != null)) {
                if (this.CurrentNodeID != wrongCurrentObject.Value.ID) {
                    try {
                        ((IRCTreeViewExtension)this._ExplorerCtrl.NavTree).SuspendEvents();
                        // The assignment happens while the tree's events are suspended, and
                        // ResumeEvents in finally restores them even if it throws.
                        this.CurrentNodeID = wrongCurrentObject.Value.ID;    
                    }
                    finally {
                        ((IRCTreeViewExtension)this._ExplorerCtrl.NavTree).ResumeEvents();
                    }
                }
            }
        }

        /// <summary>
        /// Empty hook for subclasses; the constructor subscribes it to
        /// EditorWindows_LastEditorChange.
        /// </summary>
        protected virtual void OnLastEditorChange(StateBase state) {
        }

        /// <summary>
        /// When focus enters this window and a root exists, the current object is published with
        /// both flags forced true; any exception is swallowed.
        /// </summary>
        protected virtual void OnFocusedControlChange(StateBase state) {
            try {
                if (this.ContainsFocus) {
                    if (this.GetExplorerRoot() != null) {
                        this.SetStateExplorer_CurrentObject(this.CurrentObject, true, true);
                    }
                }
            }
            catch { }
        }
        #endregion

        #region Service and state providers

        /// <summary>
        /// Each service getter looks up its provider by type in the service manager and throws a
        /// plain Exception when it is missing or of another type, so callers never receive null.
        /// </summary>
        internal CStateServiceProvider GetStateService() {
            CStateServiceProvider stProvider =
              this.m_serviceprovider.ServiceManager.Services[typeof(CStateServiceProvider)] as CStateServiceProvider;

            if (stProvider != null) {
                return stProvider;
            }
            throw new Exception("Running State Service Provider is essential for Explorer");
        }

        /// <summary>
        /// Used for the document port and for wrapping raw objects through CreateBusinessClass.
        /// </summary>
        internal CDataAccessServiceProvider GetDataAccessService() {
            CDataAccessServiceProvider dataProvider =
              this.m_serviceprovider.ServiceManager.Services[typeof(CDataAccessServiceProvider)] as CDataAccessServiceProvider;

            if (dataProvider != null) {
                return dataProvider;
            }
            throw new Exception("Running DataAccess Service Provider is essential for Explorer");
        }

        /// <summary>
        /// GraphicsService caches this result, but most callers here call the getter directly.
        /// </summary>
        internal GraphicsServiceProvider GetGraphicsService() {
            GraphicsServiceProvider gsProvider =
              this.m_serviceprovider.ServiceManager.Services[typeof(GraphicsServiceProvider)] as GraphicsServiceProvider;

            if (gsProvider != null) {
                return gsProvider;
            }
            throw new Exception("Running Graphics Service Provider is essential for Explorer");
        }

        /// <summary>
        /// Source of the context-menu definitions used before a menu pops up.
        /// </summary>
        internal CRegistryServiceProvider GetRegistryService() {
            CRegistryServiceProvider rsProvider =
              this.m_serviceprovider.ServiceManager.Services[typeof(CRegistryServiceProvider)] as CRegistryServiceProvider;

            if (rsProvider != null) {
                return rsProvider;
            }
            throw new Exception("Running Registry Service Provider is essential for Explorer");
        }

        /// <summary>
        /// Provides the Open command that the Enter key runs.
        /// </summary>
        internal ApplicationServiceProvider GetApplicationService() {
            ApplicationServiceProvider asProvider =
              this.m_serviceprovider.ServiceManager.Services[typeof(ApplicationServiceProvider)] as ApplicationServiceProvider;

            if (asProvider != null) {
                return asProvider;
            }
            throw new Exception("Running Application Service Provider is essential for Explorer");
        }

        /// <summary>
        /// Lets the editor helpers find, apply and close editors by data object.
        /// </summary>
        internal EditorWindowsServiceProvider GetEditorWindowsService() {
            EditorWindowsServiceProvider ewsProvider =
              this.m_serviceprovider.ServiceManager.Services[typeof(EditorWindowsServiceProvider)] as EditorWindowsServiceProvider;

            if (ewsProvider != null) {
                return ewsProvider;
            }
            throw new Exception("Running EditorWindows Service Provider is essential for Explorer");
        }
        #endregion


      /// <summary>
      /// Refreshes the tree.
      /// </summary>
      public virtual void RefreshTree() {
          // Store current node for selection after "reloading of explorer"
          BCExplorerBase curNode = null;

          // The expanded IDs and current object are captured only when a root exists, and restored
          // after the rebuild.
          string[] cnn = null;

          if (this.RootNode != null) {
              curNode = this.CurrentObject;
              cnn = this._ExplorerCtrl.ExpandedNodesIDs;
          }

          DataAccessPort dap = GetDataAccessPort();
          // Only an IntegrationDataAccessPort with a non-null DocumentManagement reloads its data
          // before the rebuild.
          if(dap is IntegrationDataAccessPort && dap.DocumentManagement != null) {
              ((IntegrationDataAccessPort)dap).ReloadData();
          }


          // Rebuilds the whole tree from GetExplorerRoot.
          this.InitializeTree();

          // Expansion is restored only when the rebuild produced a root.
          if (cnn != null && RootNode != null) {
              this._ExplorerCtrl.ExpandedNodesIDs = cnn;
          }

          // When the rebuilt selection differs from the saved object, the saved one is set back;
          // otherwise the current object is published again so listeners see it after the rebuild.
          if (this.CurrentObject != curNode) {
              this.CurrentObject = curNode;
          }
          else {
              this.SetStateExplorer_CurrentObject(this.CurrentObject);
          }
      }

      /// <summary>
      /// Transfers that the control requests outside a drop reuse TransferData with the arguments
      /// the control supplies.
      /// </summary>
      private void _ExplorerCtrl_ExplorerTreeTransferData(object sender, ExplorerTreeTransferDataArgs e) {
          if (e.Node != null) {
              IDataTargetItem target = e.Node.SCReference as IDataTargetItem;
              if (target != null) {
                  TransferData(target, e.TransferDataArgs);
              }
          }
      }

      /// <summary>
      /// The control asks for a data object for a node and an operation; editor changes are applied
      /// first.
      /// </summary>
      private void _ExplorerCtrl_ExplorerTreeCreateDataObjectEvent(object sender, ExplorerTreeCreateDataObjectDataArgs e) {
          e.DataObject = CreateDataObject(e.Node, e.RequestedOperation);
      }

		#region IServices,  INavigationService,Events
		/// <summary>
		/// Only buttons with a string Tag are handled, and only "Refresh" does anything; overrides
		/// can add buttons by matching their own tags.
		/// </summary>
		protected virtual void _explorerToolbar_ButtonClick(object sender, ToolBarButtonClickEventArgs e) {
      if (e.Button.Tag is string) {
		   string bt = (string)e.Button.Tag;
		   switch(bt) {
			  case"Refresh":
				RefreshTree();
				break;
		   }
		}

	}
		#region INavigationService Methods
		/// <summary>
		/// The runtime type name, so each subclass has its own ID; NavigateObject matches requests
		/// against this same name.
		/// </summary>
		public string ID {
			get { return GetType().Name; }
		}

		public NavigationServicePriority Priority {
			get {
				// Fixed High priority for every instance.
				return NavigationServicePriority.High;
			}
		}

		/// <summary>
		/// Returns true when it selects a node. A null ServiceID, or one equal to this type name
		/// compared case-sensitively, is accepted; other services' requests return false.
		/// </summary>
		public bool NavigateObject(NavigationInfo navigationInfo) {
			bool result = false;
			if (navigationInfo != null) {
				if (navigationInfo.NavigationPath != null) {
					string ServiceID = navigationInfo.NavigationPath.NavigationServiceID;
					string objectID = navigationInfo.NavigationPath.DataObjectID;
					if (ServiceID == null || string.Compare(ServiceID, GetType().Name, false) == 0) {

						if (objectID != null) {
							string targetNodeID = null;
							// First tries a node with exactly the requested object ID.
							RenderClasses.RCBase targetNode = GetNode(objectID);
							if (targetNode != null) {
								targetNodeID = objectID;
							}
							// With TargetObjectNotFound, the search walks the document's Owner
							// chain; if X is owned by Y and Y by R, and only R has a node, R is
							// selected and the result is true.
							if (targetNodeID == null && navigationInfo.NavigationFailureRule == NavigationFailureRule.TargetObjectNotFound) {
								// search parent nodes if target object was not found
								ELDENIA.DataStore.Engine.IMember targetMember = null;
								try {
									// A lookup failure is swallowed, leaving no member and so no
									// fallback.
									targetMember = GetDataAccessPort().DocumentRoot.GetObjectByID(objectID) as ELDENIA.DataStore.Engine.IMember;
								}
								catch {}
								while (targetMember != null && targetNodeID == null) {
									targetMember = targetMember.Owner as ELDENIA.DataStore.Engine.IMember;
									if (targetMember != null) {
										targetNode = GetNode(targetMember.ID);
										if (targetNode != null) {
											targetNodeID = targetMember.ID;
										}
									}
								}
							}
							// The selection changes only when some node was found.
							if (targetNodeID != null) {
								this.CurrentNodeID = targetNodeID;
								result = true;
							}
						}
						else {
							// Without an object ID, the result is true only for a request
							// addressed to this service that has no navigation attributes.
							if (ServiceID != null) {
								if (navigationInfo.NavigationPath.NavigationAttributes.Count > 0) {

									result = false;
								}
								else {
									result = true;
								}
							}
						}
					}
				}
			}


			return result;
		}


		public NavigationInfo CreateNavigationInfo(object targetObject) {
			// Returns null for every object.
			return null;
		}


		public INavigationService ParentService {
			get {
				// Navigation requests rise to the ToolWindowsServiceProvider singleton.
				return ToolWindowsServiceProvider.Instance;
			}
		}
		#endregion

    /// <summary>
    /// Mouse movement over the tree is received but does nothing here.
    /// </summary>
    private void _ExplorerCtrl_ExplorerTreeMouseMove(object sender, ExplorerTreeMouseEventArgs e) {

    }

    /// <summary>
    /// Mouse leaving the tree is received but does nothing here.
    /// </summary>
    private void _ExplorerCtrl_ExplorerTreeMouseLeave(object sender, EventArgs e) {

    }
		
		#endregion

    }
}
