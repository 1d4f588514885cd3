/*
 * Turns each data point in the requested range into one Marker2DBubble. The X value, or the
 * point's index on a scalar axis, and the Y value are mapped to pixels. The Radius value is scaled
 * between the limits set by SetRadiusRange. Any exception ends generation, keeping the markers
 * added so far.
 */
using System;
using System.Collections;
using System.Drawing;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A bubble series: a bubble at each (X, Y) whose radius grows linearly with the Radius
	/// component, from 3 pixels at its minimum to a tenth of the grid's smaller side at its maximum.
	/// </summary>
	public class SeriesMarker2DBubble : SeriesMarker2DLinear
	{
		/// <summary>
		/// Both limits start at 0 until SetRadiusRange is called. While they are equal,
		/// GetRadiusPixels gives every bubble the largest size.
		/// </summary>
		internal double minRadiusValue = 0;
		internal double maxRadiusValue = 0;
		internal const float minRadiusPixels = 3.0f;

		public SeriesMarker2DBubble(Grid grid, SeriesDrawing wrapper, Hashtable axisMap) : base(grid, wrapper, axisMap)
		{
		}

		public void SetRadiusRange(double minValue, double maxValue)
		{
			minRadiusValue = minValue;
			maxRadiusValue = maxValue;
		}

		internal float GetRadiusPixels(double value)
		{
			// The largest radius is a tenth of the grid's smaller side, but never below 3 pixels.
			// Example: on a 400×300 grid it is 30 pixels, and on a 20-pixel-high grid it stays at
			// 3.
			float maxPixels = Math.Max(minRadiusPixels, Math.Min(this.grid.Size.Width, this.grid.Size.Height) / 10.0f);
			if (maxRadiusValue <= minRadiusValue)
				return maxPixels;
			// Values outside the range are clamped to the ends. Example: with a range of 0 to 100
			// and a maximum of 30 pixels, a value of 50 gives 3 + 0.5 × 27 = 16.5 pixels, and a
			// value of 150 gives 30.
			double f = (value - minRadiusValue) / (maxRadiusValue - minRadiusValue);
			return minRadiusPixels + (float)(Math.Max(0, Math.Min(1, f)) * (maxPixels - minRadiusPixels));
		}

		public override void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
		{
			try
			{
				int startAt, endAt, totalPoints;
				CalcDataPointRange(startDataPoint, endDataPoint, out startAt, out endAt, out totalPoints);
				Series series = this.seriesDrawing.GetSeries();
				for (int row = 0; row < totalPoints; row++)
				{
					ArrayList markerLabelData = new ArrayList();
					int dataPoint = row + startAt;
					float x;
					// On a scalar axis the point's index places it and adds no X label. Otherwise
					// the X value places it and also adds a label.
					if (AxisMode.Scalar == axisX.AxisMode)
					{
						x = (float)this.axisX.TransformPoint((float)dataPoint);
					}
					else
					{
						double xVal = series.GetValue(SeriesComponent.X, dataPoint);
						x = (float)this.axisX.TransformPoint(xVal);
						CreateMarkerLabel(xVal, this.seriesDrawing, this.axisX, markerLabelData);
					}
					double yVal = series.GetValue(SeriesComponent.Y, dataPoint);
					float y = (float)this.axisY.TransformPoint(yVal);
					CreateMarkerLabel(yVal, this.seriesDrawing, this.axisY, markerLabelData);
					double rVal = series.GetValue(SeriesComponent.Radius, dataPoint);
					// The labels are built before this check, but a point with an unplottable
					// position is skipped and gets no marker.
					if (float.IsNaN(x) || float.IsInfinity(x) || float.IsNaN(y) || float.IsInfinity(y))
					{
						continue;
					}
					Marker2DBubble bubble = new Marker2DBubble(this.grid, this.seriesDrawing, dataPoint, new PointF(x, y),
						GetRadiusPixels(rVal), TextPainter.LabelPosition.Center, markerLabelData);
					this.markerList.Add(bubble);
				}
			}
			catch (Exception)
			{
			}
		}
	}
}
