using System;
using System.Collections;
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A stick series: placed like a line series, with Marker2DStick markers.
	/// </summary>
	public class SeriesMarker2DStick : SeriesMarker2DLine
	{
		public SeriesMarker2DStick(Grid grid, SeriesDrawing wrapper, Hashtable axisMap) : base(grid, wrapper, axisMap)
		{
		}

		protected override Marker2DLine CreateMarker(int dataPoint, PointF p, Marker2DLine prev, float zero, TextPainter.LabelPosition pos, ArrayList markerLabelData)
		{
			return new Marker2DStick(this.grid, this.seriesDrawing, dataPoint, p, prev, zero, pos, markerLabelData);
		}
	}
}
