using System;
using ELDENIA.Arena3D.Design;
using EngineLibrary;

namespace ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic
{
    /// <summary>
    /// The orthographic (top) camera of a scene: a camera node with no mesh of its own, set as an
    /// orthographic camera whose view is given by a position and a width.
    /// </summary>
    public class OrthoCameraNode : CameraNode
    {
        public OrthoCameraNode(Batch batch, string name)
            : base(batch, name, true)
        {
        }

        /// <summary>
        /// Looks straight down from position at the point below it, showing width units across.
        /// </summary>
        public void SetPositionAndWidth(int index, Vector position, double width)
        {
            Batch batch = Batch.Instance;
            Vector target = new Vector(position.X, position.Y, 0);
            SetCamera(batch, CAMERA_TYPE.Ortho, position, target, Convert.ToInt32(width),
                m_omCamera.Near, m_omCamera.Far, m_omCamera.FOV, index);
            batch.Run();
        }
    }
}
