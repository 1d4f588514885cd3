/*
 * Builds one horizontal bar segment of a percent-stacked chart for a single data point. The data
 * point's position on the vertical X axis gives the bar's centre line. The accumulated percentage
 * of the series before this one, plus this series' own share, gives the bar's horizontal extent on
 * the Y axis. Each call adds at most one Marker2DBar to markerList.
 */
using System;
using System.Collections;
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Percent stacked bars running across: the X axis is vertical and each segment spans its
	/// percentage from the accumulated percentage of the series before it.
	/// </summary>
	public class SeriesMarker2DBarStackedPercentHorz : SeriesMarker2DBarStackedPercent
	{
		public SeriesMarker2DBarStackedPercentHorz(Grid grid, SeriesDrawing wrapper, Hashtable axisMap, int nthSeries, int totalSeries)
			: base(grid, wrapper, axisMap, nthSeries, totalSeries)
		{
		}

		public override void GeneratePercentBarMarker(int dataPointOneBased, double seriesPercentage, double accumTotalPercent)
		{
			// A zero or negative share adds no segment, so the accumulated start passed for the
			// next series is unchanged.
			if (0.0 >= seriesPercentage)
			{
				return;
			}
			try
			{
				ArrayList markerLabelData = new ArrayList();
				float units = CalculateUsableGapWidth();
				float y = (float)this.axisX.TransformPoint(dataPointOneBased);
				// Example: with accumTotalPercent 40 and seriesPercentage 25, the segment runs
				// from 40 to 65 on the Y axis.
				float xStart = (float)this.axisY.TransformPoint(accumTotalPercent);
				float xEnd = (float)this.axisY.TransformPoint(accumTotalPercent + seriesPercentage);
				CreateMarkerLabel(seriesPercentage, this.seriesDrawing, this.axisY, markerLabelData);

				PointF barPt = new PointF(xEnd, y);
				// Min and Abs keep the rectangle's width positive even when the Y axis maps larger
				// values to smaller pixels.
				RectangleF barRect = new RectangleF(Math.Min(xStart, xEnd), y - units / 2.0f, Math.Abs(xEnd - xStart), units);
				Marker2DBar bar = new Marker2DBar(this.grid, this.seriesDrawing, this.axisX.GetSortedDataPoint(dataPointOneBased), barPt, barRect, TextPainter.LabelPosition.Center, markerLabelData);
				this.markerList.Add(bar);
			}
			catch (Exception)
			{
			}
		}
	}
}
