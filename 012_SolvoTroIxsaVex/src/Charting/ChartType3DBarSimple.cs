/*
 * Builds a 3D clustered bar chart. Each x category becomes one cluster section holding a bar per
 * reconciled series, with the bars side by side along x and sharing one z depth.
 * ReconcileAxisProperties and GetAxisData put X and Z into category mode, and Z is fixed to a
 * single slot from 0 to 1. GenerateGridDrawingObjects3D walks the on-screen x extent and fills
 * only the sections that fall inside the data range. SetAxisScalingFactor derives the x and z
 * scale from the viewport aspect ratio, the series count and BarDepthToWidthRatio.
 */
using System;

using SolvoTro.IxsaVex;
using SolvoTro.IxsaVex.Engine3D;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for ChartType3DBarSimple.
	/// </summary>
	[CLSCompliant(true)]
	public class ChartType3DBarSimple : ChartType3DBase
	{
		public ChartType3DBarSimple()
		{
		}

		public override void ReconcileAxisProperties(System.Collections.Hashtable axisMap)
		{
			base.ReconcileAxisProperties(axisMap);

			Axis3DX axisX = (Axis3DX) axisMap[AxisTypes.X3D];

			if (null != axisX)
			{
				axisX.IsGapAligned = true;
				axisX.AxisMode = AxisMode.Category;
			}

			Axis3DZ axisZ = (Axis3DZ) axisMap[AxisTypes.Z3D];

			if (null != axisZ)
			{
				axisZ.IsGapAligned = true;
				axisZ.AxisMode = AxisMode.Category;
			}
		}

		public override ChartType GetChartType()
		{
			return ChartType.BarSimple3D;
		}

		public override MarkerType GetDefaultMarkerType()
		{
			return MarkerType.Bar;
		}

		/// <summary>
		/// Only the chart's own marker type and the bar marker are accepted.
		/// </summary>
		public override bool CanMarkerCoexist(MarkerType markerType)
		{
			bool bCanCoexist = false;

			switch (markerType)
			{
				case MarkerType.CurChartType:
				case MarkerType.Bar:
					bCanCoexist = true;
					break;

				default:
					break;
			}

			return bCanCoexist;

		}

		/// <summary>
		/// Z gets a single category slot from 0 to 1 with a ZeroOrigin scale, because all bars
		/// share one depth. X is set to category mode before the base computes its range, and Y is
		/// left entirely to the base.
		/// </summary>
		public override void GetAxisData(AxisBase axis, SeriesDrawingCollection seriesDrawingList, int startDataPoint, int endDataPoint, out double minValue, out double maxValue, out int points)
		{
			if (AxisTypes.Z3D == axis.GetAxisType())
			{
				axis.AxisMode = AxisMode.Category;
				((Axis3DZ) axis).AxisScale = AxisScaleType.ZeroOrigin;
				minValue = 0;
				maxValue = 1;
				points = 1;
				return;
			}

			if (AxisTypes.X3D == axis.GetAxisType())	//	See FB. (Bar X axis category)
				axis.AxisMode = AxisMode.Category;

			base.GetAxisData(axis, seriesDrawingList, startDataPoint, endDataPoint, out minValue, out maxValue, out points);
		}

		protected override void GenerateGridDrawingObjects3D(ref ChartGenerationContext ctx, out Marker3DSingleFile marker3DSingleFileCage)
		{
			marker3DSingleFileCage = CreateCage(ref ctx, AxisOrientation.xAxis);

			int iFirstDataPoint, iLastDataPoint, iIncrement;
			CalcDataPointRange(ctx.StartDataPoint, ctx.EndDataPoint, ctx.XAxis3D.GetTotalDataPoints(), out iFirstDataPoint, out iLastDataPoint, out iIncrement);

			int iClusterCountOnScreen = 0;

			// The counter advances on every position from XExtentMin, including positions outside
			// the data range, so a section index matches the position on screen. For example, with
			// XExtentMin 2 and a first data point of 4, the point at i=4 goes into section 2.
			for (int i = (int) ctx.XExtentMin; i < (int) ctx.XExtentMax; i++)
			{
				// Both ends of the data range are inclusive here.
				if ((iFirstDataPoint <= i) && (i <= iLastDataPoint))
				{
					Marker3DSingleFile marker3DBarCluster = ConstructClusterAndItsBars(ref ctx, iClusterCountOnScreen, i, marker3DSingleFileCage);
					marker3DSingleFileCage.Add(marker3DBarCluster);
				}

				iClusterCountOnScreen++;
			}
		}	//	end of GenerateGridDrawingObjects3D

		/*
		 * @function ConstructClusterAndItsBars	Construct a cluster of multi-series bars for an X datapoint
		 */
		Marker3DSingleFile ConstructClusterAndItsBars(ref ChartGenerationContext ctx, int iSection, int X, Marker3DSingleFile Parent)
		{
			// The cluster is sub-section iSection of a cage split into (int) ctx.XExtent sections
			// along x.
			Marker3DSingleFile bar3DSeriesCluster = Parent.CreateSubordindateSection(iSection, (int) ctx.XExtent, AxisOrientation.xAxis);
			//	create each bar for a cluster

			float fInterBarToXGapPercent = (float) ((0.5 * ctx.XAxis3D.BarGap) / 100.0);
			float fInterBarToZGapPercent = (float) ((0.5 * ctx.ZAxis3D.BarGap) / 100.0);
			float fBarWidthPercent = (float) ((1.0F - 2 * fInterBarToXGapPercent)/ctx.ReconciledSeriesCount);
			float fBarDepthPercent = 1.0F - 2 * fInterBarToZGapPercent;

			// Bars start at 0 when the Y extent includes 0; otherwise they start at the edge of
			// the extent nearest 0. For example, an extent of 5 to 20 gives a base of 5.
			float fBottomPrime = ctx.YExtentMin > 0.0F ? ctx.YExtentMin : ctx.YExtentMax < 0.0F ? ctx.YExtentMax : 0.0F; // 0 will be the minimum vertical extent and the YAxis' ZeroOrigin is 0 by default.

			int iSeriesCount = 0;

			foreach (SeriesDrawing seriesDrawing in ctx.SeriesDrawingList)
			{
				if (seriesDrawing.IsReconciled)
				{
					int iSortedDataPoint = ctx.XAxis3D.GetSortedDataPoint(X);

					// Points past the end of a shorter series are skipped, and so are hidden
					// points. These series still take up their slot, because iSeriesCount advances
					// either way.
					if (iSortedDataPoint < seriesDrawing.GetSeries().DataPointCount(SeriesComponent.Y) && seriesDrawing.IsDataPointVisible(iSortedDataPoint))
					{
						float fHeight = (float) seriesDrawing.GetSeries().GetValue(SeriesComponent.Y, iSortedDataPoint);
						float fLeftPrime = fInterBarToXGapPercent + iSeriesCount * fBarWidthPercent;	//	fLeftPrime may vary depending upon the number of visibile clustered bars
						// For negative values the origin is the smaller of base and value, and the
						// height is the absolute difference. For example, a value of -3 from base
						// 0 gives a bar from -3 to 0.
						Pt3D pt3DOrigin = new Pt3D(fLeftPrime, Math.Min(fBottomPrime, fHeight), fInterBarToZGapPercent);	//	Origin point must be left-bottom of a unit volume.

						Marker3DBar bar3DNonbaselineType = new Marker3DBar(pt3DOrigin, fBarWidthPercent, Math.Abs(fHeight - fBottomPrime), fBarDepthPercent, seriesDrawing, iSortedDataPoint);
						bar3DSeriesCluster.AddRelative(bar3DNonbaselineType, AxisOrientation.yAxis);
					}

					iSeriesCount++;
				}
			}

			return bar3DSeriesCluster;
		}

		protected override void SetAxisScalingFactor(ref ChartGenerationContext ctx, ref System.Drawing.RectangleF rectViewport, out Pt3D ptScale)
		{
			// The wall thickness is taken off the viewport before the aspect ratio is computed.
			// The x scale is (width / XExtent) / (height / YExtent).
			float fWindowWidth = rectViewport.Width - ctx.Grid.Cage.WallThickness;
			float fWindowHeight = rectViewport.Height - ctx.Grid.Cage.WallThickness;
			float fAxis2GeoScaleY = fWindowWidth * ctx.YExtent / (fWindowHeight * ctx.XExtent);

			// The z scale is divided by the series count because each bar's width is also
			// 1/ReconciledSeriesCount of a category.
			float fAxis2GeoScaleZ = (float) (fAxis2GeoScaleY * ctx.ZAxis3D.BarDepthToWidthRatio/ctx.ReconciledSeriesCount);

			ptScale = new Pt3D(fAxis2GeoScaleY, 1.0F, fAxis2GeoScaleZ);
		}

		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			// The bar icon is returned whatever seriesMarkerType is passed.
			MarkerIconBase markerIcon = new MarkerIconBar(legendObjPtr);

			return markerIcon;
		}
	}
}
