using System;
using System.Drawing;
using System.Collections;

namespace SolvoTro.IxsaVex.Charting
{
    public partial class MarkerBase
    {
        /// <summary>
        /// A marker of the series at one data point: p is its anchor (the symbol point), pos
        /// where its label goes, markerLabelData the label items.
        /// </summary>
        public MarkerBase(Grid grid, SeriesDrawing wrapper, int dataPointIndex, PointF p, TextPainter.LabelPosition pos, ArrayList markerLabelData)
        {
            this.grid = grid;
            this.seriesDrawing = wrapper;
            this.dataPoint = dataPointIndex;
            this.labelPos = pos;
            this.labelData = markerLabelData;
            UpdateHitTestingForPoint(p);
        }

        protected MarkerBase()
        {
        }

        /// <summary>
        /// Moves the anchor to p; the hit rectangle is the symbol's square centred on it.
        /// </summary>
        public void UpdateHitTestingForPoint(PointF p)
        {
            this.point = p;
            float size = (seriesDrawing != null && seriesDrawing.Symbol != null) ? seriesDrawing.Symbol.Size : 8;
            this.rectMarker = new RectangleF(p.X - size / 2, p.Y - size / 2, size, size);
        }
    }
}
