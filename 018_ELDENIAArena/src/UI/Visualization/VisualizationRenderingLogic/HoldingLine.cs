using System;

namespace ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic
{
    /// <summary>
    /// The node of a holding area laid out on a line (a queue or seize area with a line): its points
    /// are those of the line, shown like the points of any holding area.
    /// </summary>
    public class HoldingLine : HoldingPoints
    {
        public HoldingLine(Batch batch)
            : base(batch)
        {
        }
    }
}
