/*
 * Builds a bubble marker's geometry, a bounding square and an elliptic path of the given pixel
 * radius, around the data point.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Drawing.Drawing2D;

namespace SolvoTro.IxsaVex.Charting
{
	public partial class Marker2DBubble
	{
		/// <summary>
		/// A bubble of the radius (in pixels) centred on p.
		/// </summary>
		public Marker2DBubble(Grid grid, SeriesDrawing wrapper, int dataPointIndex, PointF p, float radius, TextPainter.LabelPosition pos, ArrayList markerLabelData)
			: base(grid, wrapper, dataPointIndex, p, pos, markerLabelData)
		{
			this.bubbleRadius = radius;
			// The square's corner is the centre less the radius: for centre (50, 40) and radius 10
			// it is (40, 30, 20, 20).
			this.bubbleRect = new RectangleF(p.X - radius, p.Y - radius, 2 * radius, 2 * radius);
			this.bubblePath = new GraphicsPath();
			this.bubblePath.AddEllipse(this.bubbleRect);
		}
	}
}
