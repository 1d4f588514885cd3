/*
 * Editor window that edits the layout of a view configuration on a scene panel. The layout is
 * loaded from the data object when the window is built and written back only when changes are
 * applied with OK. Dirty tracking compares the action history's last done index with the index
 * saved at the last OK apply. While the window is active, each resize records the sizes of the
 * camera controls, and a one-shot 200 ms timer applies them later on the UI thread.
 */
using System;
using System.Timers;
using System.Windows.Forms;

using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.Logic;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.Editors;
using ELDENIA.Arena.UI.Services.Visualization;

namespace ELDENIA.Arena.UI.Visualization
{
    [EditorWndAttribute("SceneLayout", "ELDENIA.Arena3D.Design.ViewConfig", "service.ArenaServiceProvider.IsSimulationStopped", false, new string[] { "Edit" })]
    public partial class SceneLayoutEditor : EditorWindow, IActionHistoryContext, ILayoutPanelEditor
    {
        // Matches the first argument of the EditorWndAttribute above.
        public const string EditorWindowID = "SceneLayout";

        // InitializeComponent must run first because it creates panel1, and InitializeLayout needs
        // that panel. The history and its Updated handler are set up before any layout change can
        // record actions.
        public SceneLayoutEditor(EditorWindowsServiceProvider ewsp, BCViewConfig obj)
            : base(ewsp, obj)
        {
            InitializeComponent();

            panel1.CanBeSelected = true;
            m_history = new ActionHistory();
            m_history.Updated += new Action<ActionHistory, ActionHistoryUpdateType>(m_history_Updated);

            InitializeLayout();
            CStateServiceProvider.Instance.SubscribeState(new StateChangeHandler(ModeChangeHandler), typeof(States.Application_PackageMode), true);
        }

        // True if either of the two flags on ELDENIA.Edgtr.Inst is set.
        protected override bool BeforeInitialize()
        {
            return (ELDENIA.Edgtr.Inst.Nied || ELDENIA.Edgtr.Inst.Sedu);
        }

        // The scene window is cached only here, so SceneWindow returns null until initialization
        // has run.
        protected override void Initialize()
        {
            base.Initialize();

            sw = Vis3dServiceProvider.Instance.GetSceneWindowInstance();
        }

        // Called from the designer's Dispose between disposing the components and the base
        // Dispose. The unsubscribe and the handler removal use new delegate instances. They still
        // match the subscribed handlers because delegates compare equal by target and method.
        // After disposal History returns null.
        protected void EditorDispose(bool disposing)
        {
            if (disposing == true)
            {
                CStateServiceProvider.Instance.UnsubscribeState(new StateChangeHandler(ModeChangeHandler), typeof(States.Application_PackageMode));

                if (m_history != null)
                {
                    m_history.Updated -= new Action<ActionHistory, ActionHistoryUpdateType>(m_history_Updated);
                    m_history = null;
                }
            }
        }

        public LayoutPanel Panel
        {
            get
            {
                return panel1;
            }
        }

        public BCViewConfig DataObject
        {
            get
            {
                return (BCViewConfig)base.DataObject;
            }
        }

        public SceneWindow SceneWindow
        {
            get
            {
                return sw;
            }
        }

        protected void InitializeLayout()
        {
            // The panel ID is set before LoadLayout, so the loaded layout is tied to this view
            // config.
            panel1.ID = DataObject.ID;
            panel1.LoadLayout(DataObject.Data.Layout);
        }

        // The setter pushes the flag to every camera control. MakeFirstSnaphot sets those controls
        // itself and writes the field directly.
        private bool SnapshotingEnabled
        {
            get
            {
                return m_snapshotingEnabled;
            }
            set
            {
                m_snapshotingEnabled = value;
                foreach (LayoutControl lc in panel1.AllControls)
                    if (lc is SceneCameraControl)
                        ((SceneCameraControl)lc).SizeChangeRefreshEnabled = m_snapshotingEnabled;
            }
        }

        // Each activation clears the scene selection and takes a fresh size snapshot. OnDeactivate
        // turns snapshotting off, so resizes are handled only while the window is active.
        protected override void OnActivated(EventArgs e)
        {
            base.OnActivated(e);
            Vis3dServiceProvider.Instance.GetSceneWindowInstance().SceneObjectManager.UnselectAll();
            MakeFirstSnaphot();
        }

        protected override void OnDeactivate(EventArgs e)
        {
            SnapshotingEnabled = false;
            base.OnDeactivate(e);
        }

        protected override void AfterShowEditor()
        {
            Application.DoEvents();
        }

        // Worked example: if OK was applied when LastDoneIndex was 2, adding an action that moves
        // it to 3 sets Dirty, and an undo back to 2 clears it. On ApplyChanges, a saved index past
        // the last entry, such as 5 when Count is 4, is reset to -1 so it cannot match again.
        void m_history_Updated(ActionHistory sender, ActionHistoryUpdateType updateType)
        {
            switch (updateType)
            {
                case ActionHistoryUpdateType.ApplyChanges:
                    if (m_historyApplyChangesIndex > (m_history.Count - 1))
                        m_historyApplyChangesIndex = -1;
                    break;
                case ActionHistoryUpdateType.Added:
                case ActionHistoryUpdateType.Undo:
                    if (m_historyApplyChangesIndex == History.LastDoneIndex)
                    {
                        if (this.Dirty)
                            this.Dirty = false;
                    }
                    else
                    {
                        if (!this.Dirty)
                            this.Dirty = true;
                    }
                    break;
                default:
                    break;
            }
        }

        // Records the current size of each camera control. OnResize calls it, and the timer later
        // applies the recorded sizes through ApplyAllControlsSize.
        private void UpdateAllControlsSize()
        {
            if (panel1 != null)
            {
                foreach (LayoutControl lc in panel1.AllControls)
                    if (lc is SceneCameraControl)
                        ((SceneCameraControl)lc).UpdateLastSize();
            }
        }

        private void ApplyAllControlsSize()
        {
            if (panel1 != null)
            {
                foreach (LayoutControl lc in panel1.AllControls)
                    if (lc is SceneCameraControl)
                        ((SceneCameraControl)lc).ApplyLastSize();
            }
        }

        // Each camera control gets refresh enabled, its size recorded and applied, and is redrawn.
        // Only then is snapshotting switched on, and nothing happens if panel1 is null.
        private void MakeFirstSnaphot()
        {
            if (panel1 != null)
            {
                foreach (LayoutControl lc in panel1.AllControls)
                {
                    if (lc is SceneCameraControl)
                    {
                        SceneCameraControl sclc = (SceneCameraControl)lc;
                        sclc.SizeChangeRefreshEnabled = true;
                        sclc.UpdateLastSize();
                        sclc.ApplyLastSize();
                        lc.Refresh();
                    }
                }
                m_snapshotingEnabled = true;
            }
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            // Sizes are recorded on every resize. Because the timer does not auto-reset, it fires
            // once, 200 ms after being enabled, on the window's thread.
            if (SnapshotingEnabled && resizingTimer != null)
            {
                UpdateAllControlsSize();
                resizingTimer.Enabled = true;
            }
        }

        private void resizingTimer_Elapsed(object sender, ElapsedEventArgs e)
        {
            try
            {
                // The finally block disables the timer even if applying the sizes throws.
                ApplyAllControlsSize();
            }
            finally
            {
                resizingTimer.Enabled = false;
            }
        }

        // The selected control's help topic is tried first. The general overview page opens when
        // there is no topic or when opening the topic did not mark the event handled.
        protected override void OnHelpRequested(HelpEventArgs hevent)
        {
            LayoutControl lc = panel1.SelectedControl;
            if (lc != null && lc.Properties != null)
            {
                string topic = lc.Properties.HelpTopic;
                if (topic != null)                
                    hevent.Handled = CHelpServiceProvider.Instance.OpenContextHelp(topic);
                
            }

            if (hevent.Handled == false)            
                hevent.Handled = CHelpServiceProvider.Instance.OpenContextHelp("Views_Config_Window_Overview.htm");            
        }

        protected override void OnApplyChanges(ref PromptResult result)
        {
            // The layout is stored and the clean history position recorded only on OK. The
            // base call runs for every result.
            if (result == PromptResult.OK)
            {
                panel1.StoreLayout(DataObject.Data.Layout);
                // Saving the index here lets the history handler report the editor as clean until
                // the history moves away from this point.
                m_historyApplyChangesIndex = History.LastDoneIndex;
            }
            base.OnApplyChanges(ref result);
        }

        private void panel1_LayoutChanged(LayoutPanel sender, LayoutChangeType change)
        {
            // By default the root business object is reported. For a non-root panel, when the
            // root's display list is not None, the parent panel is wrapped and reported instead.
            BCExplorerBase bc = DataObject.GetContextRoot();
            if (sender.IsRootPanel == false && ((VDCViewConfigRoot)bc.Data).List != DisplayList.None)
                bc = new BCLayoutPanel(new VDCLayoutPanel(sender.ParentPanel));

            // A panel move reports only the moved control's business object, and nothing if the
            // panel has no control. Other changes report the chosen object with Recalculate.
            if (change == LayoutChangeType.PanelMove)
            {
                if (sender.Control != null)                
                    CStateServiceProvider.Instance.SetState(new DataAccess_ObjectModified(sender.Control.GetBusinessClass()));                
            }
            else
            {
                CStateServiceProvider.Instance.SetState(new DataAccess_ObjectModified(bc, ModificationType.Recalculate));
            }
        }

        // Only the "SceneCameraControl" type produces a control, and any other type returns null.
        // Data holding "cam1" becomes the property string "<CameraID>cam1</CameraID>". Size
        // refresh follows the current snapshot state.
        private LayoutControl panel1_GetControlInstance(object sender, LayoutControlType controlType)
        {
            switch (controlType.Type)
            {
                case "SceneCameraControl":
                    SceneCameraControl scc = new SceneCameraControl();
                    if (SnapshotingEnabled)
                        scc.SizeChangeRefreshEnabled = true;
                    if (controlType.Data != null)
                        scc.Properties.SetControlProperties(String.Format("<CameraID>{0}</CameraID>", (string)controlType.Data));
                    return scc;
                default:
                    return null;
            }
        }

        #region Implementation of IActionHistoryContext

        public ActionHistory History
        {
            get
            {
                return m_history;
            }
        }

        public ActionHistoryPath GetRootPath()
        {
            return panel1.GetRootPath();
        }

        public object GetContextByRootPath(ActionHistoryPath path)
        {
            return panel1.GetContextByRootPath(path);
        }

        public bool IsHistoryEnabled
        {
            get
            {
                // History is recorded only while the document port is loaded and the simulation is
                // stopped.
                return ((DataAccessPort)CDataAccessServiceProvider.Instance.DocumentPort).IsLoaded &&
                        ArenaServiceProvider.Instance.IsSimulationStopped();
            }
        }
        #endregion

        // Explicit interface member that returns the same panel as the public Panel property.
        LayoutPanel ILayoutPanelEditor.Panel
        {
            get { return panel1; }
        }

        #region Variables
        private SceneWindow sw;
        private ActionHistory m_history;
        private Boolean m_snapshotingEnabled;
        // -1 means no OK apply has been recorded yet, so the editor counts as dirty after the
        // first change.
        private int m_historyApplyChangesIndex = -1;
        #endregion
    }
}
