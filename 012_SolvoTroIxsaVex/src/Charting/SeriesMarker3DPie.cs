using System;
using System.Collections;
using System.Drawing;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A tilted 3D pie: the slices of SeriesMarker2DPie on a circle squashed to half its height
	/// and an eighth of the radius thick. Each slice is added once per layer of thickness, bottom
	/// layer first, so painting the list in order builds the sides under the top faces; only the
	/// top layer carries the labels.
	/// </summary>
	public class SeriesMarker3DPie : SeriesMarkerBase
	{
		internal AxisPie axisPie = null;
		internal const float pieRatio = 0.5f;

		public SeriesMarker3DPie(Grid grid, SeriesDrawing wrapper, Hashtable axisMap) : base(grid, wrapper)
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
				int thickness = Math.Max(1, (int)(radius / 8));
				PointF center = axisPie.GetCenterPoint();
				center.Y += thickness / 2;
				float sign = (RotationDirection.CounterClockwise == axisPie.Direction) ? -1.0f : 1.0f;
				for (int layer = 0; layer < thickness; layer++)
				{
					float angle = axisPie.GetStartAngle();
					for (int row = 0; row < totalPoints; row++)
					{
						int dataPoint = row + startAt;
						double value = series.GetValue(SeriesComponent.Y, dataPoint);
						float span = (float)(Math.Abs(value) / total * 360.0);
						ArrayList markerLabelData = null;
						if (layer == thickness - 1)
						{
							markerLabelData = new ArrayList();
							CreateMarkerLabel(value, this.seriesDrawing, axisPie, markerLabelData);
							markerLabelData.Add((Math.Abs(value) / total * 100.0).ToString("0.#") + "%");
						}
						float start = (sign > 0) ? angle : angle - span;
						Marker3DPie slice = new Marker3DPie(this.grid, this.seriesDrawing, dataPoint, center, radius, start, span,
							(float)value, explode, thickness, pieRatio, markerLabelData);
						slice.SetPieLayer(layer);
						this.markerList.Add(slice);
						angle += sign * span;
					}
				}
			}
			catch (Exception)
			{
			}
		}
	}
}
