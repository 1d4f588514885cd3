/*
 * Specialises the camera business object for orthographic cameras. It builds an OrthoCameraNode
 * instead of a CameraNode and routes the active-view and camera calls to that node type.
 * Transparency, move-on-top, selection highlighting, size refresh and property-change handling all
 * return at once. Selected always reads false, and assigning it clears the whole selection in the
 * scene object manager instead of storing a value.
 */
namespace ELDENIA.Arena.Logic
{
    using System.Windows.Forms;

    using ELDENIA.Arena3D.Design;
    using ELDENIA.Arena.UI.Services;
    using ELDENIA.Arena.UI.Visualization;
    using ELDENIA.Arena.UI.ToolWindows.Visualization;
    using ELDENIA.Arena.UI.Visualization.Rendering;
    using ELDENIA.DataStore.Engine;
    using ELDENIA.DataStore.Common;
    using EngineLibrary;
    using ELDENIA.ADK.Utility;
    using ELDENIA.ADK.UI;
    using ELDENIA.ADK.UI.Editors;
    using ELDENIA.ADK.UI.Services;
    using ELDENIA.ADK.UI.States;
    using ELDENIA.ADK.UI.Registration;
    using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;

    /// <summary>
    /// Ortho camera wrapper
    /// </summary>
    public class BCCameraOrtho : BCCamera
    {
        public BCCameraOrtho(Camera camera) : base(camera){ }

        #region BCSceneObjectBase Members
        /// <summary>
        /// Generic method. Create VRL node Drawing this Business Class.
        /// </summary>
        public override void CreateVrlNode(Batch batch, int parentID = -32768)
        {
            m_engineControl = batch.EngineControl;

            m_vrlNode = new OrthoCameraNode(batch, Data.Name);
            ((OrthoCameraNode)m_vrlNode).Init(this.Data);

            m_vrlNode.Create(batch, Data);

            // Check Selection
            if (this.Selected)
            {
                m_vrlNode.SetSelected(batch, true);
            }
        }
        #endregion

        public override void SetCameraActive(CAMERA_TYPE type, int index)
        {
            ((OrthoCameraNode)m_vrlNode).SetCameraActive(type, index);
            m_index = index;
        }

        public override void SetCamera(Batch batch, CAMERA_TYPE type, int index)
        {
            ((OrthoCameraNode)m_vrlNode).SetCamera(batch, type, index);
            m_index = index;
        }
        /// <summary>
        /// Sends the Ortho type with the stored m_index, then runs the batch.
        /// </summary>
        public override void SetCamera()
        {
            Batch batch = Batch.Instance;
            ((OrthoCameraNode)m_vrlNode).SetCamera(batch, CAMERA_TYPE.Ortho, m_index);
            batch.Run();
        }

        public override void SetTransparency(bool flag)
        {
            return;
        }

        public override void MoveOnTop()
        {
            return;
        }

        /// <summary>
        /// Updates the node and records the index in one call; no batch is passed.
        /// </summary>
        public void SetPositionAndWidth(int index, Vector position, double width)
        {
            ((OrthoCameraNode)m_vrlNode).SetPositionAndWidth(index, position, width);
            m_index = index;
        }

        /// <summary>
        /// Unlike the base, it copies Width from the view info and does not copy FOV.
        /// </summary>
        public override void SaveCurentCameraSettings(Camera tmpCamera, CameraPositionInfo cameraPosition)
        {
            if (cameraPosition != null)
            {
                tmpCamera.Position = cameraPosition.Position.Clone();
                tmpCamera.Target = cameraPosition.Target.Clone();
                tmpCamera.Width = cameraPosition.Width;
                tmpCamera.Near = this.Data.Near;
                tmpCamera.Far = this.Data.Far;
            }
        }
        #region BusinessClass Overrides
        /// <summary>
        /// The getter ignores any stored state. The setter ignores value, so assigning true also
        /// unselects every object.
        /// </summary>
        public override bool Selected
        {
            get
            {
                return false;
            }
            set
            {
                if (m_sceneObjectManager != null)
                {
                    m_sceneObjectManager.UnselectAll();
                }
            }
        }

        public override void SetSelectedVrl(bool value)
        {         
            return;
        }

        public override void RefreshApplicationObjectSize(Batch batch)
        {
            return;
        }

        public override void OnPropertyChanged(string propertyName)
        {
            return;
        }
        #endregion
    }
}
