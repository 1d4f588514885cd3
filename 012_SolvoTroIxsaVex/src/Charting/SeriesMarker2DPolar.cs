/*
 * Places each data point around the centre of the angular axis. The angular axis gives a direction
 * factor pair for the point's Angle, and the radial axis gives a pixel distance for its Radius.
 * The point lies at the centre plus the factors times the distance. Each marker keeps the previous
 * one it was joined to and the centre. Any exception ends generation, keeping the markers added so
 * far.
 */
using System;
using System.Collections;
using System.Drawing;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A polar series: each point at its Angle on the angular axis and its Radius on the radial
	/// axis, joined to the point before; sticks run to the centre.
	/// </summary>
	public class SeriesMarker2DPolar : SeriesMarkerBase
	{
		internal AxisAngular axisAngle = null;
		internal AxisRadial axisRadius = null;

		public SeriesMarker2DPolar(Grid grid, SeriesDrawing wrapper, Hashtable axisMap) : base(grid, wrapper)
		{
			axisAngle = (AxisAngular)axisMap[AxisTypes.Angle];
			axisRadius = (AxisRadial)axisMap[AxisTypes.Radius];
		}

		public override void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
		{
			try
			{
				int startAt, endAt, totalPoints;
				CalcDataPointRange(startDataPoint, endDataPoint, out startAt, out endAt, out totalPoints);
				Series series = this.seriesDrawing.GetSeries();
				PointF center = axisAngle.GetCenterPoint();
				Marker2DLine prev = null;
				for (int row = 0; row < totalPoints; row++)
				{
					int dataPoint = row + startAt;
					ArrayList markerLabelData = new ArrayList();
					double angle = series.GetValue(SeriesComponent.Angle, dataPoint);
					double radius = series.GetValue(SeriesComponent.Radius, dataPoint);
					CreateMarkerLabel(radius, this.seriesDrawing, this.axisRadius, markerLabelData);
					float xMod, yMod;
					axisAngle.TransformPoint(angle, out xMod, out yMod);
					float distance = axisRadius.TransformPoint(radius);
					// Example: with a centre of (200, 150), factors (0.5, −0.866) and a distance
					// of 100, the point is at (250, 63.4).
					PointF p = new PointF(center.X + xMod * distance, center.Y + yMod * distance);
					// A skipped point leaves prev unchanged, so the next drawn point is joined to
					// the last one that was drawn.
					if (float.IsNaN(p.X) || float.IsInfinity(p.X) || float.IsNaN(p.Y) || float.IsInfinity(p.Y))
					{
						continue;
					}
					Marker2DPolar marker = new Marker2DPolar(this.grid, this.seriesDrawing, dataPoint, p, prev, center, TextPainter.LabelPosition.Top, markerLabelData);
					this.markerList.Add(marker);
					prev = marker;
				}
			}
			catch (Exception)
			{
			}
		}
	}
}
