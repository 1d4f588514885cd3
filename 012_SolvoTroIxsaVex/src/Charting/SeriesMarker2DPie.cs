using System;
using System.Collections;
using System.Drawing;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A pie: one slice per data point, its angle in proportion to the point's share of the
	/// (absolute) Y total, starting at the pie axis' start angle in its direction. The pie's
	/// diameter is PieSize percent of the largest pie the axis allows.
	/// </summary>
	public class SeriesMarker2DPie : SeriesMarkerBase
	{
		internal AxisPie axisPie = null;

		public SeriesMarker2DPie(Grid grid, SeriesDrawing wrapper, Hashtable axisMap) : base(grid, wrapper)
		{
			axisPie = (AxisPie)axisMap[AxisTypes.Pie];
		}

		public override void GenerateDrawingObjects(int startDataPoint, int endDataPoint)
		{
			try
			{
				int startAt, endAt, totalPoints;
				CalcDataPointRange(startDataPoint, endDataPoint, out startAt, out endAt, out totalPoints);
				Series series = this.seriesDrawing.GetSeries();
				double total = 0;
				for (int row = 0; row < totalPoints; row++)
				{
					total += Math.Abs(series.GetValue(SeriesComponent.Y, row + startAt));
				}
				if (total <= 0)
					return;

				float radius = axisPie.GetMaxPieRadius() * this.seriesDrawing.PieSize / 100.0f;
				float explode = radius * this.seriesDrawing.PieExplodePercent / 100.0f;
				float thickness = radius * this.seriesDrawing.DoughnutThickness / 100.0f;
				PointF center = axisPie.GetCenterPoint();
				float sign = (RotationDirection.CounterClockwise == axisPie.Direction) ? -1.0f : 1.0f;
				float angle = axisPie.GetStartAngle();
				for (int row = 0; row < totalPoints; row++)
				{
					int dataPoint = row + startAt;
					double value = series.GetValue(SeriesComponent.Y, dataPoint);
					float span = (float)(Math.Abs(value) / total * 360.0);
					ArrayList markerLabelData = new ArrayList();
					// The value text, then the percent text; the slice shows one by PieUnits.
					CreateMarkerLabel(value, this.seriesDrawing, axisPie, markerLabelData);
					markerLabelData.Add((Math.Abs(value) / total * 100.0).ToString("0.#") + "%");
					float start = (sign > 0) ? angle : angle - span;
					Marker2DPie slice = new Marker2DPie(this.grid, this.seriesDrawing, dataPoint, center, radius, start, span,
						(float)value, explode, thickness, TextPainter.LabelPosition.Center, markerLabelData);
					this.markerList.Add(slice);
					angle += sign * span;
				}
			}
			catch (Exception)
			{
			}
		}
	}
}
