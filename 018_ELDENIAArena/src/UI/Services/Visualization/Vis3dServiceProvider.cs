/*
 * Runs as an automatically started package service that backs the 3D visualization editors' menu
 * and shortcut-menu commands: camera and edit modes, perspective, ortho and split layouts, view
 * synchronization, walkthrough, saved camera views, undo and redo, delete and rename,
 * find-in-scene, opening style classes, and splitting or merging sub-states. The command
 * attributes refer to this class's boolean methods and properties by string, such as
 * "service.Vis3dServiceProvider.IsEditable", as enable and visibility conditions, so renaming
 * those members silently breaks the menus. Two flags record which editor was opened last, updated
 * from the EditorWindows_LastEditorChange state, and they gate the scene window and style class
 * commands and the status bar unit text. Most handlers read the selection from the
 * Application_CurrentObject state, act through the first open SceneWindow and its
 * SceneViewManager, and announce changes by setting state objects such as
 * DataAccess_ObjectModified.
 */
using System;
using System.Collections.Generic;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using System.Windows.Forms;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.Arena.UI.States.Visualization;
using ELDENIA.Arena.UI.Visualization.States;
using ELDENIA.Arena.UI.States;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Visualization;
using ADK = ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Engine;
using ELDENIA.Arena3D.VisualizationComponent;
using System.Diagnostics;
using ELDENIA.Arena.UI.Visualization.ToolWindows;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Editors;
using ELDENIA.ADK.UI.Navigation;
using EngineLibrary;
using ELDENIA.Arena.UI.Visualization.Resizers;

namespace ELDENIA.Arena.UI.Services.Visualization
{
    [ServiceProvider(ServiceStartup.Auto, new string[] { "ArenaServiceProvider" })]
    public class Vis3dServiceProvider : IPackageService, IDisposable
    {
        // Singleton services captured once in the constructor, so those services must already be
        // available when this provider is constructed.
        private ToolWindowsServiceProvider m_twsp;
        private CStateServiceProvider m_stateService;
        private GraphicsServiceProvider GSP;
        private ModeServiceProvider MSP;

        // Written only by State_LastEditorChange. IsStyleClassEditorActive and IsSceneWindowActive
        // return these flags, and UpdateEditorStatusBarPanel reads them.
        private bool m_StyleClassEditorActive = false;
        private bool m_SceneEditorActive = false;

        public Vis3dServiceProvider()
        {
            m_twsp = ToolWindowsServiceProvider.Instance;
            m_stateService = CStateServiceProvider.Instance;
            GSP = GraphicsServiceProvider.Instance;
            MSP = ModeServiceProvider.Instance;

            // One subscription uses a state name string and the other a state type; Dispose must
            // unsubscribe with the same key form for each, or the callbacks stay registered.
            m_stateService.SubscribeState(State_LastEditorChange, "EditorWindows_LastEditorChange");
            m_stateService.SubscribeState(State_EngineMode, typeof(ELDENIA.Arena.UI.Visualization.States.Visualization_EngineMode));

            // Seeds initial values so the checked-state expressions in the attributes, such as
            // EqualStr(state.StyleClassEditor_View.Value.ToString,"Front"), have a value before
            // any command runs: the Front view is selected, and walkthrough and view
            // synchronization start off.
            m_stateService.SetState(new StyleClassEditor_View(CameraViewType.Front));
            m_stateService.SetState(new Visualization_WalkthroughMode(false));
            m_stateService.SetState(new Visualization_ViewSynchronization(false));
        }

        #region IDisposable interface implementation
        // Explicit interface implementation, so it is reachable only through an IDisposable
        // reference. It removes both constructor subscriptions so the state service stops calling
        // back into this instance.
        void IDisposable.Dispose()
        {
            m_stateService.UnsubscribeState(State_LastEditorChange, "EditorWindows_LastEditorChange");
            m_stateService.UnsubscribeState(State_EngineMode, typeof(ELDENIA.Arena.UI.Visualization.States.Visualization_EngineMode));
        }
        #endregion

        #region IPackageService members
        // Empty because all setup, including the state subscriptions and initial states, happens
        // in the constructor.
        public void Initialize()
        {
        }
        #endregion

        public static Vis3dServiceProvider Instance
        {
            // Fetches the instance already registered with the service manager, keyed by type, and
            // casts it. It never constructs one.
            get { return (Vis3dServiceProvider)CServiceManager.Instance.Services[typeof(Vis3dServiceProvider)]; }
        }

        
      
        
        #region Context menu handlers for ARENA tool windows

        // Explorer shortcut menu handlers --------------------------------------------------

        protected BCVisualization2 Root
        {
            // Casts the document root directly, so an open document whose root is not a
            // BCVisualization2 raises an InvalidCastException here rather than returning null.
            get { return (BCVisualization2)CDataAccessServiceProvider.Instance.DocumentPort.DocumentRoot; }
        }

        // Offered on entity, global variable, resource and transporter design objects and enabled
        // by IsEditable. It reuses OpenLinkedObject, which works from the
        // Application_CurrentObject state and ignores the sender.
        [ContextMenuItemServiceProviderMethod("EditClassStyle", "Edit &Style Class", 120, null, "Edit graphic style class assigned to this objects", System.Windows.Forms.Shortcut.None, "service.Vis3dServiceProvider.IsEditable", null, null,
            new string[] { "ELDENIA.Arena3D.Design.Entity", "ELDENIA.Arena3D.Design.GlobalVariable", "ELDENIA.Arena3D.Design.Resource", "ELDENIA.Arena3D.Design.Transporter" })]
        public void EditStyleClass(object sender, EventArgs e)
        {
            OpenLinkedObject(sender, e);
        }


        // The object is not passed along: the handler only brings the property tool window forward
        // through ActivateTool(true).
        [ContextMenuItemServiceProviderMethod("Properties", "&Properties", 1000, "Properties", "Displays object's properties", System.Windows.Forms.Shortcut.None,
                new string[] { "ELDENIA.Arena3D.Design.Visualization", "ELDENIA.Arena3D.Design.ResourceFile", "ELDENIA.Arena3D.Design.SceneNodeTemplate", "ELDENIA.Arena3D.Design.Dashboard", 
                                         "ELDENIA.Arena3D.Design.Scene", "ELDENIA.Arena3D.Design.ViewConfig", 
                                         "ELDENIA.Arena.Logic.VDCDefaultCamera", "ELDENIA.Arena.Logic.VDCSceneRoot", "ELDENIA.Arena.Logic.VDCSceneFolderL1", "ELDENIA.Arena.Logic.VDCSceneFolderL2",
                                         "ELDENIA.Arena3D.Design.Entity","ELDENIA.Arena3D.Design.GlobalVariable","ELDENIA.Arena3D.Design.Resource","ELDENIA.Arena3D.Design.Queue",
                                         "ELDENIA.Arena3D.Design.Storage","ELDENIA.Arena3D.Design.SeizeArea","ELDENIA.Arena3D.Design.Route","ELDENIA.Arena3D.Design.Station",
                                         "ELDENIA.Arena.Logic.VDCStationGroup", 
                                         "ELDENIA.Arena3D.Design.Light", "ELDENIA.Arena3D.Design.Camera", "ELDENIA.Arena3D.Design.StaticGraphicsObject"})]
        
        public void FocusPropertiesToolWindow(object sender, EventArgs e)
        {
            PropertyToolWindow.Instance.ActivateTool(true);
        }

        public bool IsApplicationEditMode()
        {
            // Used as the enable condition for most view commands, and returns the Default flag of
            // the current application mode.
            return MSP.CurrentMode.Default;
        }

        public bool IsEditable()
        {
            // Editing needs the simulation to be stopped and at least one of the two flags on
            // Edgtr.Inst to be set.
            return ArenaServiceProvider.Instance.IsSimulationStopped() && (Edgtr.Inst.Sedu || Edgtr.Inst.Nied);
        }

        // F2 switches to camera mode. The item is enabled in application edit mode, visible while
        // the scene window is the last opened editor, and checked while the engine mode state
        // holds the camera value.
        [MenuItemServiceProviderMethod("View/MoveCamera", "&Camera Mode", 15100, "pan", "Camera Mode", Shortcut.F2, "service.Vis3dServiceProvider.IsApplicationEditMode",
                    "service.Vis3dServiceProvider.IsSceneWindowActive", "EqualStr(state.Visualization_EngineMode.Value.ToString,\"IrrlichtModeCamera\")")]
        public void MoveCameraWithMenuHandler(object sender, EventArgs e)
        {
            if (IsSceneWindowOpened)
            {
                // Only the state is set here; State_EngineMode, subscribed in the constructor,
                // pushes the mode to the scene window, so the checked mark and the window cannot
                // disagree.
                m_stateService.SetState(new Visualization_EngineMode(IrrlichtMode.IrrlichtModeCamera));                                
            }            
        }

        [MenuItemServiceProviderMethod("View/MoveObject", "&Edit Mode", 16000, "EditMode", "Edit Mode", Shortcut.F3, "service.Vis3dServiceProvider.IsEditable",
                    "service.Vis3dServiceProvider.IsSceneWindowActive", "EqualStr(state.Visualization_EngineMode.Value.ToString,\"IrrlichtModeEdit\")")]
        public void MoveObjectWithMenuHandler(object sender, EventArgs e)
        {
            // Edit mode uses IsEditable as its condition, which is stricter than camera mode
            // because it also requires a stopped simulation. Nothing happens when no scene window
            // is open.
            if (IsSceneWindowOpened)
                m_stateService.SetState(new Visualization_EngineMode(IrrlichtMode.IrrlichtModeEdit));
        }

        public SceneWindowDisplayType DisplayType
        {
            get
            {
                // The check has to come first because GetSceneWindowInstance would otherwise open
                // a scene window just to read its display type.
                if (!IsSceneWindowOpened) // SceneWindow instance might not exist
                    return SceneWindowDisplayType.Undefined;
                return GetSceneWindowInstance().DisplayType;
            }
        }

        // The separator's order value 16999 places it directly before the perspective item at
        // 17000.
        [MenuItemSeparator("View", 16999)]
        [MenuItemServiceProviderMethod("View/PerspectiveView", "&Perspective View", 17000, "perspective", "Perspective View", Shortcut.None, "service.Vis3dServiceProvider.IsApplicationEditMode", "service.Vis3dServiceProvider.IsSceneWindowActive",
                    "EqualStr(state.Visualization_DisplayType.Value.ToString,\"SinglePerspective\")")]
        public void PerspectiveViewMenuHandler(object sender, EventArgs e)
        {
            // GetSceneWindowInstance opens the scene design editor if none is open, and any
            // exception from the view manager is reported instead of escaping into the menu
            // framework.
            try
            {
                GetSceneWindowInstance().SceneViewManager.SetPerspectiveViewMenuHandler();
            }
            catch (Exception ex) { CReports.ReportError(ex); }
        }


        [MenuItemServiceProviderMethod("View/OrthoView", "O&rtho View", 18000, "ortho", "Ortho View", Shortcut.None, "service.Vis3dServiceProvider.IsApplicationEditMode",
                    "service.Vis3dServiceProvider.IsSceneWindowActive",  "EqualStr(state.Visualization_DisplayType.Value.ToString,\"SingleOrtho\")")]
        public void OrthoViewMenuHandler(object sender, EventArgs e)
        {
            try
            {
                GetSceneWindowInstance().SceneViewManager.SetOrthoViewMenuHandler();
            }
            catch (Exception ex) { CReports.ReportError(ex); }
        }

        [MenuItemServiceProviderMethod("View/SplitView", "Spl&it View", 19000, "splitview", "Toggle view between split and perspective view", Shortcut.None, "service.Vis3dServiceProvider.IsApplicationEditMode",
                    "service.Vis3dServiceProvider.IsSceneWindowActive", "EqualStr(state.Visualization_DisplayType.Value.ToString,\"Split\")")]
        public void ChangeToSplitViewWithMenuHandler(object sender, EventArgs e)
        {
            // Guarded by IsSceneWindowOpened, so unlike the perspective and ortho handlers this
            // one never opens a scene window.
            if (IsSceneWindowOpened)
            {
                GetSceneWindowInstance().SceneViewManager.ChangeSplitModeMenuHandler();
            }
        }

        public bool IsViewSyncEnabled()
        {
            // Synchronization only applies to the split layout. DisplayType returns Undefined when
            // no scene window is open, so the item is disabled then.
            return IsApplicationEditMode() && DisplayType == SceneWindowDisplayType.Split;
        }

        // The checked mark is bound directly to the Visualization_ViewSynchronization state, which
        // the constructor seeds as false.
        [MenuItemSeparator("View", 19999)]
        [MenuItemServiceProviderMethod("View/ViewSync", "View S&ynchronization", 20000, "viewsync", "Camera View Synchronization", Shortcut.None, "service.Vis3dServiceProvider.IsViewSyncEnabled",
                    "service.Vis3dServiceProvider.IsSceneWindowActive", "state.Visualization_ViewSynchronization")]
        public void ChangeViewSynchronizationHandler(object sender, EventArgs e)
        {
            try
            {
                GetSceneWindowInstance().SceneViewManager.SwitchViewSynhronization();
            }
            catch (Exception ex) { CReports.ReportError(ex); }
        }

        // Enabled through IsWalkThroughEnabled, and checked from the Visualization_WalkthroughMode
        // state that the constructor seeds as false.
        [MenuItemServiceProviderMethod("View/WalkthroughMode", "&Walkthrough Mode", 21000, "walkthrough", "Toggle camera walkthrough mode", Shortcut.None, "service.Vis3dServiceProvider.IsWalkThroughEnabled",
                    "service.Vis3dServiceProvider.IsSceneWindowActive", "state.Visualization_WalkthroughMode")]
        public void WalkThroughModeMenuHandler(object sender, EventArgs e)
        {
            try
            {
                GetSceneWindowInstance().SceneViewManager.SetWalkthroughMode();
            }
            catch (Exception ex) { CReports.ReportError(ex); }
        }

        [MenuItemServiceProviderMethod("View/ViewAll", "View &All Scene", 22000, "ZoomAll", "View All Scene", Shortcut.None, "service.Vis3dServiceProvider.IsApplicationEditMode", "service.Vis3dServiceProvider.IsSceneWindowActive", null, MenuItemMergeType.Merge, null, null)]
        public void ViewAllScene(object sender, EventArgs e)
        {
            // Fits the whole scene into the current view. It is enabled in edit mode and visible
            // while the scene window is the last opened editor.
            GetSceneWindowInstance().SceneViewManager.ViewAllScene();
        }

        [MenuItemServiceProviderMethod("View/HomeView", "Ho&me View", 23000, "HomeView", "Home View", Shortcut.None, "service.Vis3dServiceProvider.IsWalkThroughEnabled", "service.Vis3dServiceProvider.IsSceneWindowActive", null, MenuItemMergeType.Merge, null, null)]
        public void HomeViewHandler(object sender, EventArgs e)
        {
            // Shares its enable condition with walkthrough mode and resets the perspective camera
            // to its home position.
            GetSceneWindowInstance().SceneViewManager.SetHomeViewForPerspectiveCamera();
        }

        [MenuItemServiceProviderMethod("View/SaveView", "&Save View", 24000, "camerasave", "Saving of Current View",
            Shortcut.None, "service.Vis3dServiceProvider.IsEditable", "service.Vis3dServiceProvider.IsSceneWindowActive", "!service.Vis3dServiceProvider.IsSceneWindowOpened")]
        public void SaveViewMenuHandler(object sender, EventArgs e)
        {
            try
            {
                SceneWindow win = GetSceneWindowInstance();
                // The scene window's data object is the Scene, whose Cameras list feeds the
                // dialog.
                var scene = (Scene)win.DataObject.Data;

                SceneViewManager viewManager = GetSceneWindowInstance().SceneViewManager;
                // The dialog lets the user either pick an existing camera from the scene to
                // overwrite or type a name for a new view.
                SaveViewDialog dlg = new SaveViewDialog(scene.Cameras);

                // The camera type is preset from the layout. Split preselects ortho and lets the
                // user change it, while single ortho and single perspective lock the type to
                // match. Undefined leaves the dialog's defaults untouched.
                if (viewManager.DisplayType == SceneWindowDisplayType.Split)
                {
                    dlg.SelectedCameraType = CameraType.Ortho;
                    dlg.CameraTypeEnabled = true;
                }
                else if (viewManager.DisplayType == SceneWindowDisplayType.SingleOrtho)
                {
                    dlg.SelectedCameraType = CameraType.Ortho;
                    dlg.CameraTypeEnabled = false;
                }
                else if (viewManager.DisplayType == SceneWindowDisplayType.SinglePerspective)
                {
                    dlg.SelectedCameraType = CameraType.Perspective;
                    dlg.CameraTypeEnabled = false;
                }

                if (dlg.ShowDialog() == DialogResult.OK)
                {
                    // The position is captured only after the dialog closes with OK, for the
                    // camera type chosen in the dialog.
                    CameraPositionInfo positionInfo = win.SceneViewManager.GetCurrentCameraPosition(dlg.SelectedCameraType);

                    // A selected view means an existing camera is overwritten; otherwise a new
                    // camera may be created.
                    if (dlg.SelectedView != null)
                    {
                        var prevCamera = win.SceneObjectManager.GetBClass(dlg.SelectedView.ID) as BCCamera;
                        if (prevCamera != null)
                        {
                            // When the stored camera's type differs from the captured one, the
                            // active camera of the stored type is reset before updating. For
                            // example, overwriting a perspective camera with an ortho position
                            // first resets the active perspective camera.
                            if (prevCamera.Data.Type != positionInfo.Type)
                                win.SceneViewManager.ResetActiveCamera(prevCamera.Data.Type);
                            prevCamera.ActionUpdateCamera(positionInfo);
                        }
                        else
                            CReports.ReportInfo("Operation failed: selected camera doesn't exist in SceneObjectManager", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                    else
                    {
                        // With no existing view selected and an empty name, the dialog's OK saves
                        // nothing.
                        if (!string.IsNullOrEmpty(dlg.SelectedViewName))
                        {
                            // create new
                            BCCamera.ActionAdd(win, win.BCScene, dlg.SelectedViewName, positionInfo);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                CReports.ReportError(ex);
            }
        }

        public bool IsWalkThroughEnabled()
        {
            // Short-circuit order matters: GetSceneWindowInstance is reached only when a scene
            // window is already open, so evaluating this condition never opens one.
            return IsSceneWindowOpened && IsApplicationEditMode() && GetSceneWindowInstance().IsWalkThroughEnabled();
        }

        // Builds a menu label from the editor explorer's root. When the root is a scene node
        // template root, the state label for its type is appended to "&Insert "; for any other
        // root or no root, the result is just "&Insert ".
        public string GetInsertStateLabelByContext()
        {
            string prefix = "&Insert ";
            //Scene Node Templates selected
            var explorer = EditorExplorerToolWindow.Instance;
            if (explorer.RootNode != null)
            {
                var bclass = explorer.RootNode.SCReference;
                if (bclass is BCSceneNodeTemplateRoot)
                {
                    SceneNodeType type = ((BCSceneNodeTemplateRoot)bclass).Data.Type;
                    prefix += BCSceneNodeState.GetStateLabelByType(type);
                }
            }
            return prefix;
        }
        #endregion

        #region MenuItem Handlers for the Scene window

        // Scene window menu handlers --------------------------------------------------

        [MenuItemServiceProviderMethod("View/Front", "&Front", 26000, "front", "Switch front camera view", Shortcut.None,
            null, "service.Vis3dServiceProvider.IsStyleClassEditorActive", "EqualStr(state.StyleClassEditor_View.Value.ToString,\"Front\")")]
        public void SwitchToFrontView(object sender, EventArgs e)
        {
            // The five camera view handlers only set the StyleClassEditor_View state. Their items
            // are visible while the style class editor was the last opened editor and checked when
            // the state's value string matches the view name.
            CStateServiceProvider.Instance.SetState(new StyleClassEditor_View(CameraViewType.Front));
        }

        [MenuItemServiceProviderMethod("View/Back", "Bac&k", 27000, "back", "Switch back camera view", Shortcut.None,
            null, "service.Vis3dServiceProvider.IsStyleClassEditorActive", "EqualStr(state.StyleClassEditor_View.Value.ToString,\"Back\")")]
        public void SwitchToBackView(object sender, EventArgs e)
        {
            CStateServiceProvider.Instance.SetState(new StyleClassEditor_View(CameraViewType.Back));
        }

        [MenuItemServiceProviderMethod("View/Left", "&Left", 28000, "left", "Switch left camera view", Shortcut.None,
            null, "service.Vis3dServiceProvider.IsStyleClassEditorActive", "EqualStr(state.StyleClassEditor_View.Value.ToString,\"Left\")")]
        public void SwitchToLeftView(object sender, EventArgs e)
        {
            CStateServiceProvider.Instance.SetState(new StyleClassEditor_View(CameraViewType.Left));
        }

        [MenuItemServiceProviderMethod("View/Right", "&Right", 29000, "right", "Switch right camera view", Shortcut.None,
            null, "service.Vis3dServiceProvider.IsStyleClassEditorActive", "EqualStr(state.StyleClassEditor_View.Value.ToString,\"Right\")")]
        public void SwitchToRightView(object sender, EventArgs e)
        {
            CStateServiceProvider.Instance.SetState(new StyleClassEditor_View(CameraViewType.Right));
        }

        [MenuItemServiceProviderMethod("View/Top", "To&p", 30000, "top", "Switch top camera view", Shortcut.None,
            null, "service.Vis3dServiceProvider.IsStyleClassEditorActive", "EqualStr(state.StyleClassEditor_View.Value.ToString,\"Top\")")]
        public void SwitchToTopView(object sender, EventArgs e)
        {
            CStateServiceProvider.Instance.SetState(new StyleClassEditor_View(CameraViewType.Top));
        }

        // Ctrl+Z. The action is routed to whichever editor is active, through its action history.
        [MenuItemServiceProviderMethod("Edit/Undo", "&Undo", 40000, null, "Undo the last action of the active editor", Shortcut.CtrlZ)]
        public void UndoHandler(object sender, EventArgs e)
        {
            ActionHistory history = ActiveEditorHistory;
            // Does nothing when the active editor has no history or nothing left to undo; redo
            // follows the same rule.
            if (history != null && history.CanUndo)
                history.Undo();
        }

        [MenuItemServiceProviderMethod("Edit/Redo", "&Redo", 41000, null, "Redo the last undone action of the active editor", Shortcut.CtrlY)]
        public void RedoHandler(object sender, EventArgs e)
        {
            ActionHistory history = ActiveEditorHistory;
            if (history != null && history.CanRedo)
                history.Redo();
        }

        /// <summary>
        /// The action history of the active editor (the scene window, the layout and style class editors); null for
        /// an editor without one.
        /// </summary>
        private static ActionHistory ActiveEditorHistory
        {
            get
            {
                // The "as" cast yields null for any active editor that does not implement
                // IActionHistoryContext, which makes Undo and Redo no-ops there.
                IActionHistoryContext context = EditorWindowsServiceProvider.Instance.ActiveEditorWindow as IActionHistoryContext;
                return context != null ? context.History : null;
            }
        }

        // Uses the Replace merge type, and enables itself from the selected explorer object's
        // IsDeleteEnabled value.
        [MenuItemServiceProviderMethod("Edit/Delete", "&Delete", 50000, "Delete", "Delete currently selected object", Shortcut.None,
            "state.Application_CurrentObject.ExplorerValue.IsDeleteEnabled", null, null, MenuItemMergeType.Replace, null, null)]
        public void DeleteObject(object sender, EventArgs e)
        {
            try
            {
                Application_CurrentObject currentObjectState = m_stateService.GetState(typeof(Application_CurrentObject)) as Application_CurrentObject;
                // Only selections that come from an explorer are handled, and the explorer's ID
                // chooses which tool window performs the delete.
                if (!currentObjectState.IsNone && currentObjectState.Value is BCExplorerBase)
                {
                    // Selections from explorers other than these two IDs are ignored.
                    switch (((BCExplorerBase)currentObjectState.Value).ExplorerID)
                    {
                        case "EditorExplorerToolWindow":
                            EditorExplorerToolWindow editorExplorer = EditorExplorerToolWindow.Instance;
                            // Deletes only while the explorer's own current object still has the
                            // same ID as the state's selection, so a selection state that no
                            // longer matches the explorer cannot delete a different object.
                            if (editorExplorer.CurrentObject != null && currentObjectState.Value.ID == editorExplorer.CurrentObject.ID)
                                editorExplorer.DeleteObject(this, new EventArgs());
                            break;
                        case "DocumentExplorerToolWindow":
                            DocumentExplorerToolWindow documentExplorer = DocumentExplorerToolWindow.Instance;
                            if (documentExplorer.CurrentObject != null && currentObjectState.Value.ID == documentExplorer.CurrentObject.ID)
                                documentExplorer.DeleteObject(this, new EventArgs());
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                CReports.ReportError(ex);
            }
        }

        [MenuItemServiceProviderMethod("Edit/Rename", "Re&name", 52000, null, "Rename currently selected object", Shortcut.None,
            "state.Application_CurrentObject.ExplorerValue.IsRenameEnabled", null, null, MenuItemMergeType.Replace, null, null)]
        public void RenameObject(object sender, EventArgs e)
        {
            try
            {
                // Follows the same dispatch and ID match as DeleteObject, but starts in-place name
                // editing instead of deleting.
                Application_CurrentObject currentObjectState = m_stateService.GetState(typeof(Application_CurrentObject)) as Application_CurrentObject;
                if (!currentObjectState.IsNone && currentObjectState.Value is BCExplorerBase)
                {
                    switch (((BCExplorerBase)currentObjectState.Value).ExplorerID)
                    {
                        case "EditorExplorerToolWindow":
                            EditorExplorerToolWindow editorExplorer = EditorExplorerToolWindow.Instance;
                            if (editorExplorer.CurrentObject != null && currentObjectState.Value.ID == editorExplorer.CurrentObject.ID)
                                editorExplorer.EditObjectName();
                            break;
                        case "DocumentExplorerToolWindow":
                            DocumentExplorerToolWindow documentExplorer = DocumentExplorerToolWindow.Instance;
                            if (documentExplorer.CurrentObject != null && currentObjectState.Value.ID == documentExplorer.CurrentObject.ID)
                                documentExplorer.EditObjectName();
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                CReports.ReportError(ex);
            }
        }

        #endregion


        #region Helper Methods
        #region Scene Window Methods

        public bool IsSceneDesignEnabled
        {
            // True only when the visualization has no scene design yet and editing is allowed.
            get { return (Root.Data.SceneDesign == null && IsEditable()); }
        }

        private SceneWindow SceneWindow
        {
            get
            {
                // Returns the first SceneWindow among the open editors, or null when there is
                // none. Unlike GetSceneWindowInstance, it never opens one.
                foreach (EditorWindow editor in EditorWindowsServiceProvider.Instance.EditorWindows)
                    if (editor is SceneWindow)
                        return (SceneWindow)editor;
                return null;
            }
        }

        public bool IsSceneWindowOpened
        {
            get { return SceneWindow != null; }
        }

        public bool IsStyleClassEditorActive
        {
            get { return m_StyleClassEditorActive; }
        }

        // Returns the first open SceneWindow. When none is open, it opens the root's scene design
        // editor, so callers that must not open a window check IsSceneWindowOpened first.
        public SceneWindow GetSceneWindowInstance()
        {
            SceneWindow sw;
            foreach (EditorWindow editor in EditorWindowsServiceProvider.Instance.EditorWindows)
            {
                if (editor is SceneWindow)
                {
                    sw = (SceneWindow)editor;
                    return sw;
                }
            }

            BCVisualization2 root = Root;
            // Assumes the editor opened for the root's scene design is a SceneWindow, and casts it
            // directly.
            return (SceneWindow)EditorWindowsServiceProvider.Instance.OpenEditor(root.SceneDesign);
        }

        /// <summary>
        /// Responding to the change in state of the last active editor window.
        /// </summary>
        private void State_LastEditorChange(StateBase state)
        {
            EditorWindows_LastEditorChange args = state as EditorWindows_LastEditorChange;
            // A close clears only the closed editor's flag. An open sets both flags from the
            // opened editor's ID, so the last opened editor wins. For example, opening the style
            // editor while a scene window stays open sets m_SceneEditorActive to false.
            switch (args.Action)
            {
                case EditorChangeAction.EditorClosed:
                    {
                        if (args.EditorId == "GraphicStyleEditor")
                            m_StyleClassEditorActive = false;
                        if (args.EditorId == "SceneWindow")
                            m_SceneEditorActive = false;
                        break;
                    }
                case EditorChangeAction.EditorOpened:
                    {
                        m_StyleClassEditorActive = (args.EditorId == "GraphicStyleEditor");
                        m_SceneEditorActive = (args.EditorId == "SceneWindow");
                        break;
                    }
            }
            // The status bar is refreshed after every editor change, including changes that
            // affected neither flag.
            UpdateEditorStatusBarPanel();
        }

        public void UpdateEditorStatusBarPanel()
        {
            string miniToolBarvalue = null;
            // The text stays null, clearing the panel, unless one of the two editors is flagged
            // and the visualization has a scene design. In that case it reads "Unit: " followed by
            // the design's DisplayUnit.
            if (m_StyleClassEditorActive || m_SceneEditorActive)
            {
                ELDENIA.Arena3D.Design.Visualization visualization = (ELDENIA.Arena3D.Design.Visualization)Root.Data;
                if (visualization.SceneDesign != null)
                    miniToolBarvalue = string.Format("Unit: {0}", visualization.SceneDesign.DisplayUnit);
            }
            StatusBarServiceProvider.Instance.StatusBarPanels["Editor"].Text = miniToolBarvalue;
        }

        private void State_EngineMode(StateBase state)
        {
            // Other state types are ignored.
            if (state is Visualization_EngineMode)
            {
                IrrlichtMode mode = ((Visualization_EngineMode)state).Value;

                if (IsSceneWindowOpened)
                {
                    SceneWindow win = GetSceneWindowInstance();
                    // The engine mode is assigned only when it differs, so the window is not told
                    // to switch to a mode it is already in.
                    if (win.EngineMode != mode)
                        win.EngineMode = mode;
                }
            }
        }
        #endregion

        // Enabled only in application edit mode, for a scene object selected in the editor
        // explorer that is neither an ortho camera nor a light.
        public bool IsFindInSceneCmdEnabled()
        {
            bool enabled = false;
            if (IsApplicationEditMode())
            {
                Application_CurrentObject currentObjectState = m_stateService.GetState("Application_CurrentObject") as Application_CurrentObject;
                if (currentObjectState != null && currentObjectState.Value is BCSceneObjectBase)
                {
                    BCExplorerBase sceneObject = (BCExplorerBase)currentObjectState.Value;
                    if (sceneObject.ExplorerID == "EditorExplorerToolWindow")
                    {
                        // Non-camera objects and perspective cameras pass this test; ortho cameras
                        // fail.
                        if (!(sceneObject.Data is ELDENIA.Arena3D.Design.Camera) || ((ELDENIA.Arena3D.Design.Camera)sceneObject.Data).Type != CameraType.Ortho)
                        {
                            if (!(sceneObject.Data is ELDENIA.Arena3D.Design.Light))
                                enabled = true;
                        }
                    }
                }
            }
            return enabled;
        }

        [MenuItemSeparator("View", 24999)]
        [MenuItemServiceProviderMethod("View/FindInScene", "&Find Object in Scene", 25000, null, "Find selected object in Scene window", Shortcut.None, "service.Vis3dServiceProvider.IsFindInSceneCmdEnabled", "service.Vis3dServiceProvider.IsSceneWindowActive", null,
            MenuItemMergeType.Merge, null, null)]
        public void FindInSceneHandler(object sender, EventArgs e)
        {
            Application_CurrentObject currentObjectState = m_stateService.GetState("Application_CurrentObject") as Application_CurrentObject;
            if (!currentObjectState.IsNone && currentObjectState.Value is BCSceneObjectBase)
            {
                BCExplorerBase sceneObject = (BCExplorerBase)currentObjectState.Value;
                // The navigation path has two segments: the first opens the scene design editor by
                // its ID, and the second selects the object by ID inside the scene window. The
                // Stop rule ends navigation at the first segment that fails.
                NavigationSegment[] segments = new NavigationSegment[2];
                ELDENIA.Arena3D.Design.Visualization visualization = ((BCObjectBase)CDataAccessServiceProvider.Instance.DocumentPort.DocumentRoot).Data as ELDENIA.Arena3D.Design.Visualization;
                if (visualization != null)
                {
                    segments[0] = new NavigationSegment("EditorWindowsServiceProvider", new NavigationAttribute[] { new NavigationAttribute(NavigationAttributeType.ID, visualization.SceneDesign.ID) });
                    segments[1] = new NavigationSegment("SceneWindow", new NavigationAttribute[] { new NavigationAttribute(NavigationAttributeType.ID, sceneObject.Data.ID) });
                    NavigationInfo navigationInfo = new NavigationInfo(segments, NavigationFailureRule.Stop);
                    // Cameras need a view that can show them, so a single perspective layout is
                    // switched to ortho first. An Active modification is then published for the
                    // camera before navigating.
                    if (sceneObject is BCCamera)
                    {
                        if (GetSceneWindowInstance().SceneViewManager.DisplayType == SceneWindowDisplayType.SinglePerspective)
                            GetSceneWindowInstance().SceneViewManager.SetOrthoViewMenuHandler();
                        m_stateService.SetState(new DataAccess_ObjectModified(sceneObject, ModificationType.Active));
                    }
                    NavigationServiceProvider.Instance.NavigateObject(navigationInfo);
                    // Returning here skips the failure report, which is reached only when the
                    // document root's data is not a Visualization.
                    return;
                }
                CReports.ReportInfo("Navigation failed.");
            }
        }

        // helper methods 
        public bool IsOpenLinkObjectEnabled()
        {
            // True only in edit mode with editing allowed, and only for a selected scene node
            // template link.
            bool enabled = false;
            if (IsApplicationEditMode() && IsEditable())
            {
                Application_CurrentObject currentObjectState = m_stateService.GetState("Application_CurrentObject") as Application_CurrentObject;
                return (currentObjectState != null && currentObjectState.Value is BCSceneNodeTemplateLink);
            }
            return enabled;
        }


        [MenuItemServiceProviderMethod("View/OpenLink", "Open &Link", 2001, null, "Open linked object", Shortcut.None, "service.Vis3dServiceProvider.IsOpenLinkObjectEnabled", "service.Vis3dServiceProvider.IsSceneWindowActive", null,
           MenuItemMergeType.Merge, null, null)]
        public void OpenLinkedObject(object sender, EventArgs e)
        {
            Application_CurrentObject currentObjectState = m_stateService.GetState(typeof(Application_CurrentObject)) as Application_CurrentObject;
            if (!currentObjectState.IsNone)
            {
                AnimatedObject animObj = null;
                // A template link resolves to its parent data, and any other explorer object
                // resolves to its own data. Anything that is not an AnimatedObject leaves animObj
                // null, and then nothing happens.
                if (currentObjectState.Value is BCSceneNodeTemplateLink)
                    animObj = ((BCSceneNodeTemplateLink)currentObjectState.Value).ParentData as AnimatedObject;
                else if (currentObjectState.Value is BCExplorerBase)
                    animObj = ((BCExplorerBase)currentObjectState.Value).Data as AnimatedObject;

                if (animObj != null)
                {
                    // The default template is shared, so before opening it the object gets its own
                    // style class named after it. For example, an object named "Truck" gets "Truck
                    // Style".
                    if (animObj.Template.IsDefault)
                    {
                        // An open scene window is required, because the object's scene counterpart
                        // is looked up in the window below.
                        if (!IsSceneWindowOpened)
                        {
                            CReports.ReportInfo("Operation failed. Scene window is not accessible!");
                            return;
                        }

                        //attach new style class to object
                        string sntName = animObj.Name + " Style";
                        VDCSimulationObjectType type = BCSceneNodeTemplate.ConvertFromSceneNodeType2SimulationObjectType(animObj.Template.Type);
                        // The new template is created in the scene that owns the object, with a
                        // simulation type converted from the old template's node type, and is then
                        // marked as not default.
                        SceneNodeTemplate snt = BCSceneNodeTemplate.CreateSnTemplate((Scene)animObj.Owner, type, sntName, false);
                        snt.IsDefault = false;

                        PGWAnimatedObject pgwObject = null;
                        SceneWindow win = GetSceneWindowInstance();
                        BCSceneObjectBase sceneObject = win.SceneObjectManager.GetBClass(animObj.ID);
                        pgwObject = sceneObject.PGWObject as PGWAnimatedObject;
                        // When the scene object has an animated PGW wrapper, the style class is
                        // set by name through it; otherwise the template is assigned directly to
                        // the data object.
                        if (pgwObject != null)
                            pgwObject.StyleClass = snt.Name;
                        else
                            animObj.Template = snt;

                        // Two notifications follow in this order: first the new template is added,
                        // then the object's StyleClass property is modified, so listeners see the
                        // template before the reference to it.
                        DataAccess_ObjectModified modified = new DataAccess_ObjectModified(new BCSceneNodeTemplate(snt), ModificationType.Added);
                        m_stateService.SetState(modified);
                        BCExplorerBase animObjClass = (BCExplorerBase)CDataAccessServiceProvider.Instance.CreateBusinessClass(animObj);
                        modified = new DataAccess_ObjectModified(animObjClass, ModificationType.Property);
                        modified.ChangedProperty = "StyleClass";
                        m_stateService.SetState(modified);
                    }

                    // Opens the object's current template, which is either its existing
                    // non-default one or the one just created.
                    BCExplorerBase templateClass = (BCExplorerBase)CDataAccessServiceProvider.Instance.CreateBusinessClass(animObj.Template);
                    EditorWindowsServiceProvider.Instance.OpenEditor(templateClass);
                }
            }
        }
        #endregion //HELPER METHODS

        #region **************  STATE MACHINE - CONDITIONS

        public bool IsCamera()
        {
            if (IsSceneWindowOpened)
            {
                // Only checked while a scene window is open; the item is then enabled for a
                // selected camera.
                Application_CurrentObject currentObjectState = m_stateService.GetState("Application_CurrentObject") as Application_CurrentObject;
                return (!currentObjectState.IsNone && currentObjectState.Value is BCCamera);
            }
            return false;
        }

        [MenuItemServiceProviderMethod("View/SetActiveCamera", "Set Active &View", 26000, null, "Select active camera for perspective view in Scene window",
        Shortcut.None, "service.Vis3dServiceProvider.IsCamera", "service.Vis3dServiceProvider.IsSceneWindowActive", null, MenuItemMergeType.Merge, null, null)]
        public void SetActiveCamera(object sender, EventArgs e)
        {
            Application_CurrentObject currentObjectState = m_stateService.GetState("Application_CurrentObject") as Application_CurrentObject;
            if (!currentObjectState.IsNone && currentObjectState.Value is BCCamera)
            {
                BCCamera camera = (BCCamera)currentObjectState.Value;

                // The camera's data is handed to the view manager as the active camera for the
                // perspective view.
                GetSceneWindowInstance().SceneViewManager.SetActiveCameraMenuHandler(camera.Data);
                //force property refresh
                m_stateService.SetState(new DataAccess_ObjectModified(currentObjectState.Value, ModificationType.Active));
            }
            else
                CReports.ReportInfo("Menu command applied to wrong explorer object.");
        }

        public bool IsSceneWindowActive()
        {
            // Returns the flag for whether the scene window was the last opened editor, not
            // whether a scene window exists.
            return m_SceneEditorActive;
        }

        public bool IsSaveCurentCameraSettingsEnabled()
        {
            // Requires edit mode, editing allowed, and a selected camera.
            if (IsApplicationEditMode() && IsEditable())
            {
                Application_CurrentObject currentObjectState = m_stateService.GetState("Application_CurrentObject") as Application_CurrentObject;
                return (!currentObjectState.IsNone && currentObjectState.Value is BCCamera);
            }
            return false;
        }

        [MenuItemServiceProviderMethod("View/SaveCurrentCameraSettings", "Save Curre&nt View Settings", 27000, null, "Save current settings of perspective camera",
           Shortcut.None, "service.Vis3dServiceProvider.IsSaveCurentCameraSettingsEnabled", "service.Vis3dServiceProvider.IsSceneWindowActive", null)]
        public void SaveCurentCameraSettings(object sender, EventArgs e)
        {
            Application_CurrentObject currentObjectState = m_stateService.GetState("Application_CurrentObject") as Application_CurrentObject;
            if (!currentObjectState.IsNone && currentObjectState.Value is BCCamera)
            {
                SceneWindow win = GetSceneWindowInstance();
                // The camera is looked up by ID in the scene window's object manager, not taken
                // from the selection state.
                var explicitcamera = win.SceneObjectManager.GetBClass(currentObjectState.Value.ID) as BCCamera;

                if (explicitcamera != null)
                {

                    CameraType type;
                    // The camera type is chosen from the layout: the single layouts fix it, split
                    // uses the camera's own type, and any other layout reports an error and stops.
                    switch (win.DisplayType)
                    {
                        case SceneWindowDisplayType.SingleOrtho:
                            type = CameraType.Ortho;
                            break;
                        case SceneWindowDisplayType.SinglePerspective:
                            type = CameraType.Perspective;
                            break;
                        case SceneWindowDisplayType.Split:
                            type = explicitcamera.Data.Type;
                            break;
                        default:
                            CReports.ReportInfo("Operation failed: there is undefined camera mode in Scene window", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return;
                    }

                    CameraPositionInfo positionInfo = win.SceneViewManager.GetCurrentCameraPosition(type);

                    // The camera is updated only when the view manager returned a position for the
                    // chosen type.
                    if (positionInfo != null)
                    {
                        // As in SaveViewMenuHandler, a type mismatch resets the active camera of
                        // the stored type before the update.
                        if (explicitcamera.Data.Type != positionInfo.Type)
                            win.SceneViewManager.ResetActiveCamera(explicitcamera.Data.Type);
                        explicitcamera.ActionUpdateCamera(positionInfo);
                        return;
                    }
                }
                else
                {
                    CReports.ReportInfo("Operation failed: selected camera doesn't exist in SceneObjectManager", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }
            }
            else
                CReports.ReportInfo("Menu command applied to wrong explorer object.", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
        #endregion

        #region **************   Style Class Editing

        private BCSceneNodeState GetCurrentSceneNodeStateObject()
        {
            // Reads the editor explorer's current object directly rather than the
            // Application_CurrentObject state, and yields null when it is not a scene node state.
            return EditorExplorerToolWindow.Instance.CurrentObject as BCSceneNodeState;
        }

        // The separator is shown when either the split item or the merge item is visible.
        [ContextMenuItemSeparatorConditional(150, "service.Vis3dServiceProvider.IsSplitSubstatesVisible OR service.Vis3dServiceProvider.IsMergeSubstatesVisible", new string[] { "ELDENIA.Arena3D.Design.SceneNodeState" })]
        [ContextMenuItemServiceProviderMethod("SplitToSubstates", "&Split to sub-states", 100, null, "Create sub-states enabling to define diferrent animation for each recognized sub-state", Shortcut.None, null,
            "service.Vis3dServiceProvider.IsSplitSubstatesVisible", null, new string[] { "ELDENIA.Arena3D.Design.SceneNodeState" })]
        public void SplitSubstatesHandler(object sender, EventArgs e)
        {
            BCSceneNodeState current = GetCurrentSceneNodeStateObject();
            if (current != null)
                current.PGWObject.ActionCreateSubStates();
        }


        [ContextMenuItemServiceProviderMethod("MergeSubstates", "&Merge siblings by this state", 100, null, "Merge sibling states by the state", Shortcut.None, null,
            "service.Vis3dServiceProvider.IsMergeSubstatesVisible", null, new string[] { "ELDENIA.Arena3D.Design.SceneNodeState" })]
        public void MergeSubstatesHandler(object sender, EventArgs e)
        {
            BCSceneNodeState current = GetCurrentSceneNodeStateObject();
            if (current != null)
                current.PGWObject.ActionMergeSubStates();
        }

        public bool IsMergeSubstatesVisible()
        {
            BCSceneNodeState currentSNState = GetCurrentSceneNodeStateObject();
            // Merging is offered only for states whose names are segmented.
            return (currentSNState != null && currentSNState.IsSegmentedName);
        }

        public bool IsSplitSubstatesVisible()
        {
            // Splitting is offered only for unsegmented states owned by a non-default entity
            // template.
            BCSceneNodeState currentNode = GetCurrentSceneNodeStateObject();
            if (currentNode != null)
            {
                // Assumes that a scene node state's owner is always a SceneNodeTemplate, and casts
                // it without checking.
                SceneNodeTemplate snTemplate = (SceneNodeTemplate)currentNode.Data.Owner;
                if (snTemplate.Type == SceneNodeType.Entity && !snTemplate.IsDefault)
                {
                    return !currentNode.IsSegmentedName;
                }
            }
            return false;
        }

        #endregion //Style Class Editing      
    }

}
