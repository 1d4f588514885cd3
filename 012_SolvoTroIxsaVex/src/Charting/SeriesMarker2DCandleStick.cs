/*
 * Turns each data point in the requested range into one Marker2DCandleStick. The X position comes
 * from the point's index or its X value. The four price values are mapped to pixels on the Y axis
 * at that same X. Any exception ends generation, keeping the markers added so far.
 */
using System;
using System.Collections;
using System.Drawing;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A candlestick series: at each X a box from Open to Close on a line from Low to High.
	/// </summary>
	public class SeriesMarker2DCandleStick : SeriesMarker2DLinear
	{
		public SeriesMarker2DCandleStick(Grid grid, SeriesDrawing wrapper, Hashtable axisMap) : base(grid, wrapper, axisMap)
		{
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
					// The price values are read at the index returned by the X axis'
					// GetSortedDataPoint. The X position uses the unsorted position row + startAt.
					int dataPoint = this.axisX.GetSortedDataPoint(row + startAt);
					float x;
					if (AxisMode.Scalar == axisX.AxisMode)
					{
						x = (float)this.axisX.TransformPoint((float)(row + startAt));
					}
					else
					{
						x = (float)this.axisX.TransformPoint(series.GetValue(SeriesComponent.X, row + startAt));
					}
					// An X that cannot be plotted skips the whole candle before any labels are
					// made.
					if (float.IsNaN(x) || float.IsInfinity(x))
					{
						continue;
					}
					// The labels are appended in the order High, Low, Open, Close, so the marker
					// receives them in that order.
					PointF high = ValuePoint(series, SeriesComponent.High, dataPoint, x, markerLabelData);
					PointF low = ValuePoint(series, SeriesComponent.Low, dataPoint, x, markerLabelData);
					PointF open = ValuePoint(series, SeriesComponent.Open, dataPoint, x, markerLabelData);
					PointF close = ValuePoint(series, SeriesComponent.Close, dataPoint, x, markerLabelData);
					this.markerList.Add(new Marker2DCandleStick(this.grid, this.seriesDrawing, dataPoint, high, low, open, close, TextPainter.LabelPosition.Top, markerLabelData));
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// Maps one component's value to a point at the shared X. As a side effect, it appends that
		/// value's label to markerLabelData.
		/// </summary>
		private PointF ValuePoint(Series series, SeriesComponent comp, int dataPoint, float x, ArrayList markerLabelData)
		{
			double val = series.GetValue(comp, dataPoint);
			CreateMarkerLabel(val, this.seriesDrawing, this.axisY, markerLabelData);
			return new PointF(x, (float)this.axisY.TransformPoint(val));
		}
	}
}
