using System;
using System.Drawing;
using System.Collections;

namespace SolvoTro.IxsaVex.Charting
{
	public partial class Marker2DLine
	{
		/// <summary>
		/// The segment is drawn from the previous marker's point (from p itself for the first
		/// point); the stick goes down to xAxisZero, the screen Y of the axis' zero.
		/// </summary>
		public Marker2DLine(Grid grid, SeriesDrawing wrapper, int dataPointIndex, PointF p, Marker2DLine prev, float xAxisZero, TextPainter.LabelPosition pos, ArrayList markerLabelData)
			: base(grid, wrapper, dataPointIndex, p, pos, markerLabelData)
		{
			this.previousMarker = prev;
			this.startPoint = (prev != null) ? prev.Point : p;
			this.pointXAxisZero = new PointF(p.X, xAxisZero);
		}
	}
}
