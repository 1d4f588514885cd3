using System;
using System.Collections;
using System.Drawing;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A line series: one Marker2DLine per point, each joined to the one before; labels above
	/// the points. On a vertical X axis the roles of the axes are swapped.
	/// </summary>
	public class SeriesMarker2DLine : SeriesMarker2DLinear
	{
		public SeriesMarker2DLine(Grid grid, SeriesDrawing wrapper, Hashtable axisMap) : base(grid, wrapper, axisMap)
		{
		}

		public override void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
		{
			try
			{
				int startAt, endAt, totalPoints;
				CalcDataPointRange(startDataPoint, endDataPoint, out startAt, out endAt, out totalPoints);
				bool horizontal = this.axisX.IsAxisHorizontal();
				float zero = (float)this.axisY.TransformPoint(this.axisY.GetZeroValue());
				Marker2DLine prev = null;
				for (int row = 0; row < totalPoints; row++)
				{
					ArrayList markerLabelData = new ArrayList();
					int dataPoint = this.axisX.GetSortedDataPoint(row + startAt);
					float x;
					if (AxisMode.Scalar == axisX.AxisMode)
					{
						x = (float)this.axisX.TransformPoint((float)(row + startAt));
					}
					else
					{
						double xVal = this.seriesDrawing.GetSeries().GetValue(SeriesComponent.X, row + startAt);
						x = (float)this.axisX.TransformPoint(xVal);
						CreateMarkerLabel(xVal, this.seriesDrawing, this.axisX, markerLabelData);
					}
					double yVal = this.seriesDrawing.GetSeries().GetValue(SeriesComponent.Y, dataPoint);
					float y = (float)this.axisY.TransformPoint(yVal);
					CreateMarkerLabel(yVal, this.seriesDrawing, this.axisY, markerLabelData);
					if (float.IsNaN(x) || float.IsInfinity(x) || float.IsNaN(y) || float.IsInfinity(y))
					{
						continue;
					}
					PointF p = horizontal ? new PointF(x, y) : new PointF(y, x);
					Marker2DLine marker = CreateMarker(dataPoint, p, prev, zero,
						horizontal ? TextPainter.LabelPosition.Top : TextPainter.LabelPosition.Right, markerLabelData);
					this.markerList.Add(marker);
					prev = marker;
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// The marker of one point; scatter and stick series give their own kind.
		/// </summary>
		protected virtual Marker2DLine CreateMarker(int dataPoint, PointF p, Marker2DLine prev, float zero, TextPainter.LabelPosition pos, ArrayList markerLabelData)
		{
			return new Marker2DLine(this.grid, this.seriesDrawing, dataPoint, p, prev, zero, pos, markerLabelData);
		}
	}
}
