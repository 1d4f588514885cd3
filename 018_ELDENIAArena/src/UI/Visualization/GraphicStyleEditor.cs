using System;
using System.Drawing;
using System.Windows.Forms;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Editors;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.States.Visualization;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// The style class editor ("GraphicStyleEditor", opened for a style class by Vis3dServiceProvider.OpenLinkedObject
    /// and EditStyleClass). The style class's states show in the Editor Explorer (BCSceneNodeTemplateRoot, the
    /// context the editor gives the style class), their edits go into the editor's history, a state dropped
    /// from the toolbox is added, and the current state's mesh is previewed in the view that StyleClassEditor_View
    /// names (View/Front ... Top), from the preview image cache on the snapshot maker.
    /// </summary>
    [EditorWnd("GraphicStyleEditor", "ELDENIA.Arena3D.Design.SceneNodeTemplate", "service.ArenaServiceProvider.IsSimulationStopped", false)]
    public class GraphicStyleEditor : EditorWindow, IActionHistoryContext
    {
        private ActionHistory m_history = new ActionHistory();
        private PictureBox m_preview = new PictureBox();
        private ImageCacheItem m_images;
        private BCSceneNodeTemplateRoot m_root;

        public GraphicStyleEditor(EditorWindowsServiceProvider ewsp, BCSceneNodeTemplate obj)
            : base(ewsp, obj)
        {
            Text = obj.Name;
            m_preview.Dock = DockStyle.Fill;
            m_preview.SizeMode = PictureBoxSizeMode.CenterImage;
            m_preview.BackColor = GraphicResourceProvider.PreviewBackColor;
            m_preview.AllowDrop = true;
            m_preview.DragOver += (s, e) => e.Effect = e.Data.GetDataPresent(typeof(ToolboxType)) ? DragDropEffects.Copy : DragDropEffects.None;
            m_preview.DragDrop += (s, e) => DropToolboxType(e.Data.GetData(typeof(ToolboxType)) as ToolboxType);
            Controls.Add(m_preview);
            obj.SetEditorContext(this);
            m_root = (BCSceneNodeTemplateRoot)obj.GetContextRoot();
            m_root.ChildrenRefreshed += Root_ChildrenRefreshed;
            CStateServiceProvider.Instance.SubscribeState(State_Changed, typeof(StyleClassEditor_View));
            CStateServiceProvider.Instance.SubscribeState(State_Changed, typeof(Application_CurrentObject));
            CStateServiceProvider.Instance.SubscribeState(State_Changed, typeof(DataAccess_ObjectModified));
        }

        public new BCSceneNodeTemplate DataObject
        {
            get { return (BCSceneNodeTemplate)base.DataObject; }
        }

        public BCSceneNodeTemplateRoot Root
        {
            get { return m_root; }
        }

        /// <summary>
        /// The image in the preview: the current state's mesh (the first state's when the current object is
        /// not a state of this style class) seen from the StyleClassEditor_View view.
        /// </summary>
        public Image Preview
        {
            get { return m_preview.Image; }
        }

        protected override void AfterShowEditor()
        {
            UpdatePreview();
        }

        /// <summary>
        /// A toolbox state item adds a state of the default name for the item.
        /// </summary>
        public void DropToolboxType(ToolboxType type)
        {
            if (type != null && Root.IsEditable)
            {
                string name = Root.CreateDefaultName(type.Type);
                if (name != null)
                    Root.ActionAddState(name);
            }
        }

        /// <summary>
        /// A split or merge regroups the states: the Editor Explorer shows them again.
        /// </summary>
        private void Root_ChildrenRefreshed(BCSceneNodeTemplateRoot root)
        {
            if (EditorExplorerToolWindow.Instance != null)
                EditorExplorerToolWindow.Instance.RefreshTree();
        }

        private void State_Changed(StateBase state)
        {
            if (IsDisposed)
                return;
            DataAccess_ObjectModified modified = state as DataAccess_ObjectModified;
            BCSceneNodeState changed = modified == null ? null : modified.Value as BCSceneNodeState;
            EditorExplorerToolWindow explorer = EditorExplorerToolWindow.Instance;
            if (changed != null && explorer != null && (modified.Type == ModificationType.New ? changed.Data.Owner == DataObject.Data
                : modified.Type == ModificationType.Remove && explorer.GetNode(changed.ID) != null))
            {
                // A state added or removed: the Editor Explorer shows the states again, with the added state
                // (or the style class, for a removed one) selected.
                explorer.RefreshTree();
                explorer.CurrentNodeID = modified.Type == ModificationType.New ? changed.ID : m_root.ID;
            }
            // A changed object may be the previewed mesh: its pictures are made again.
            if (modified != null && m_images != null)
                m_images.ResetImages();
            UpdatePreview();
        }

        private void UpdatePreview()
        {
            Application_CurrentObject current = CStateServiceProvider.Instance.GetState(typeof(Application_CurrentObject)) as Application_CurrentObject;
            BCSceneNodeState state = current == null ? null : current.Value as BCSceneNodeState;
            ELDENIA.Arena3D.Design.SceneNodeState data = state != null && state.Data.Owner == DataObject.Data ? state.Data
                : DataObject.Data.States.Count > 0 ? DataObject.Data.States[0] : null;
            if (data == null || data.Mesh == null)
            {
                m_preview.Image = null;
                return;
            }
            if (m_images == null)
                m_images = new ImageCacheItem(data.Mesh, GraphicResourceProvider.Instance.SnapshotMaker.GetMeshSnapshot);
            else if (m_images.Mesh != data.Mesh)
                m_images.Mesh = data.Mesh;
            StyleClassEditor_View view = CStateServiceProvider.Instance.GetState(typeof(StyleClassEditor_View)) as StyleClassEditor_View;
            m_preview.Image = m_images[view == null ? CameraViewType.Front : view.Value, PreviewImageSizeType.Large, GraphicResourceProvider.PreviewBackColor];
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && m_root != null)
            {
                CStateServiceProvider.Instance.UnsubscribeState(State_Changed, typeof(StyleClassEditor_View));
                CStateServiceProvider.Instance.UnsubscribeState(State_Changed, typeof(Application_CurrentObject));
                CStateServiceProvider.Instance.UnsubscribeState(State_Changed, typeof(DataAccess_ObjectModified));
                m_root.ChildrenRefreshed -= Root_ChildrenRefreshed;
                m_root = null;
                DataObject.SetEditorContext(null);
            }
            base.Dispose(disposing);
        }

        #region IActionHistoryContext

        public ActionHistory History
        {
            get { return m_history; }
        }

        public bool IsHistoryEnabled
        {
            get { return ArenaServiceProvider.Instance.IsSimulationStopped(); }
        }

        public ActionHistoryPath GetRootPath()
        {
            return new ActionHistoryPath(DataObject.ID);
        }

        public object GetContextByRootPath(ActionHistoryPath path)
        {
            return Root;
        }

        #endregion
    }
}
