using System;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic
{
    /// <summary>
    /// An end point of a route drawn by a ConnectorNode, placed at a station rather than stored
    /// with the route's points.
    /// </summary>
    public class ConnectorPoint : ISceneElement
    {
        public int Index { get; set; }

        public Vector Position { get; set; }

        public Vector Rotation { get; set; }
    }
}
