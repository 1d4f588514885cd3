using System;
using System.Collections;
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A scatter series: placed like a line series, with Marker2DScatter markers.
	/// </summary>
	public class SeriesMarker2DScatter : SeriesMarker2DLine
	{
		public SeriesMarker2DScatter(Grid grid, SeriesDrawing wrapper, Hashtable axisMap) : base(grid, wrapper, axisMap)
		{
		}

		protected override Marker2DLine CreateMarker(int dataPoint, PointF p, Marker2DLine prev, float zero, TextPainter.LabelPosition pos, ArrayList markerLabelData)
		{
			return new Marker2DScatter(this.grid, this.seriesDrawing, dataPoint, p, prev, zero, pos, markerLabelData);
		}
	}
}
