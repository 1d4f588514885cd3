/*
 * Builds a 3D 100-percent stacked area chart. As in the plain stacked area, each x step becomes
 * one stack with a stratum per series, but every value is rescaled to its share of the total at
 * that position. GetAxisData fixes the Y range at 0 to 100 and only works out the largest point
 * count among the area series. ConstructStackAndItsStrata first sums the clamped values at both
 * ends of the step, then turns each series' values into percentages of those sums.
 * GenerateGridDrawingObjects3D chains the stacks, and unlike the plain stacked area it also marks
 * the top edges as shared.
 */
using System;
using System.Collections;

using SolvoTro.IxsaVex;
using SolvoTro.IxsaVex.Engine3D;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for ChartType3DAreaStackedPercent.
	/// </summary>
	[CLSCompliant(true)]
	public class ChartType3DAreaStackedPercent : ChartType3DZStacked
	{
		public ChartType3DAreaStackedPercent()
		{
		}

		public override ChartType GetChartType()
		{
			return ChartType.AreaStackedPercent3D;
		}

		public override MarkerType GetDefaultMarkerType()
		{
			return MarkerType.Area;
		}

		/// <summary>
		/// Only the chart's own marker type and the area marker are accepted.
		/// </summary>
		public override bool CanMarkerCoexist(MarkerType markerType)
		{
			bool bCanCoexist = false;

			switch (markerType)
			{
				case MarkerType.CurChartType:
				case MarkerType.Area:
					bCanCoexist = true;
					break;

				default:
					break;
			}

			return bCanCoexist;
		}

		/// <summary>
		/// On top of the ChartType3DZStacked reconciliation, this only sets X not to be gap
		/// aligned.
		/// </summary>
		public override void ReconcileAxisProperties(Hashtable axisMap)
		{
			base.ReconcileAxisProperties(axisMap);

			Axis3DX axisX = (Axis3DX) axisMap[AxisTypes.X3D];

			if (null != axisX)
			{
				axisX.IsGapAligned = false;
			}
		}

		/// <summary>
		/// Every axis except Y is handled by ChartType3DZStacked.
		/// </summary>
		public override void GetAxisData(AxisBase axis, SeriesDrawingCollection seriesDrawingList, int startDataPoint, int endDataPoint, out double minValue, out double maxValue, out int points)
		{
			if (AxisTypes.Y3D != axis.GetAxisType())
			{
				base.GetAxisData(axis, seriesDrawingList, startDataPoint, endDataPoint, out minValue, out maxValue, out points);
				return;
			}

			// The Y range stays 0 to 100 whatever the data. Only points depends on the series: it
			// becomes the largest MaxDataPoints among series with the Area or CurChartType marker,
			// and it stays 0 when there are none.
			minValue = 0;
			maxValue = 100;
			points = 0;

			try
			{
				foreach (SeriesDrawing seriesDrawing in seriesDrawingList)
				{
					if(MarkerType.Area == seriesDrawing.MarkerType || MarkerType.CurChartType == seriesDrawing.MarkerType)
					{
						seriesDrawing.MapToXPrime = false;
						seriesDrawing.MapToYPrime = false;

						//  If there are overlaid series in the area, then take the largest value
						if(points < seriesDrawing.MaxDataPoints)
							points = seriesDrawing.MaxDataPoints;
					}
				}
			}
			catch (Exception)
			{
			}
		}	//	end of GetAxisData

		protected override void GenerateGridDrawingObjects3D(ref ChartGenerationContext ctx, out Marker3DSingleFile marker3DSingleFileCage)
		{
			// The cage and tape are set up the same way as in the plain stacked area, with one
			// stratum slot for each reconciled series.
			marker3DSingleFileCage = CreateCage(ref ctx, AxisOrientation.xAxis);

			SeriesDrawingCollection reconciledSeriesDrawingList = ctx.SeriesDrawingList.FetchAllReconciledSeriesDrawingObjects();
			Marker3DSingleFileStratumCoop marker3DSingleFileCageSeriesTape
				= new Marker3DSingleFileStratumCoop(marker3DSingleFileCage.OriginPoint, marker3DSingleFileCage.Width,
				marker3DSingleFileCage.Height, marker3DSingleFileCage.Depth, AxisOrientation.xAxis, reconciledSeriesDrawingList.Count);
			marker3DSingleFileCage.Add(marker3DSingleFileCageSeriesTape);

			int iFirstDataPoint, iLastDataPoint, iIncrement;
			// The range is taken from the X axis total data point count, which all the series
			// share.
			CalcDataPointRange(ctx.StartDataPoint, ctx.EndDataPoint, ctx.XAxis3D.GetTotalDataPoints(), out iFirstDataPoint, out iLastDataPoint, out iIncrement);
			
			Marker3DStratumStackCoop marker3DSegmentPrev = null;	//	stack of beams previously processed	
			for (int i = iFirstDataPoint; i < iLastDataPoint; i++)
			{
				Marker3DStratumStackCoop marker3DSegment = ConstructStackAndItsStrata(ref ctx, reconciledSeriesDrawingList, i, marker3DSingleFileCageSeriesTape);

				if (null != marker3DSegment)
				{
					marker3DSingleFileCageSeriesTape.Add(marker3DSegment);

					bool bIsNeighborLeftConsistent = null != marker3DSegmentPrev;

					marker3DSegment.IncludeSurface(Surface.Left, !bIsNeighborLeftConsistent);
					marker3DSegment.SetSharedEdge(Edge.BottomLeft, bIsNeighborLeftConsistent);
					// Top edges are shared here too. In every non-null stack the strata add up to
					// 100 at both ends, so neighbouring stacks meet at the same height.
					marker3DSegment.SetSharedEdge(Edge.TopLeft, bIsNeighborLeftConsistent);
					marker3DSegment.SetSharedEdge(Edge.BackLeft, bIsNeighborLeftConsistent);
					marker3DSegment.SetSharedEdge(Edge.FrontLeft, bIsNeighborLeftConsistent);

					if (null != marker3DSegmentPrev)
					{
						marker3DSegmentPrev.IncludeSurface(Surface.Right, false);
						marker3DSegmentPrev.SetSharedEdge(Edge.BottomRight, true);
						marker3DSegmentPrev.SetSharedEdge(Edge.TopRight, true);
						marker3DSegmentPrev.SetSharedEdge(Edge.BackRight, true);
						marker3DSegmentPrev.SetSharedEdge(Edge.FrontRight, true);
					}
				}

				// This is assigned even when the segment is null, so an empty step resets the
				// left-neighbour check.
				marker3DSegmentPrev = marker3DSegment;	//	stack of beams previously processed
			}
		}

		/// <summary>
		/// Builds the percent stack for step X to X+1. The first pass needs the totals before any
		/// share can be worked out, so the values are read twice.
		/// </summary>
		Marker3DStratumStackCoop ConstructStackAndItsStrata(ref ChartGenerationContext ctx, SeriesDrawingCollection reconciledList,
			int X, Marker3DSingleFileStratumCoop singleFileCoop)
		{
			float fBarGapPercent = (float) ((0.5 * ctx.ZAxis3D.BarGap) / 100.0);
			float fBarWidthPercent = 1.0F - 2 * fBarGapPercent;

			Pt3D pt3DOriginPoint = new Pt3D(X, (float) ctx.YAxis3D.GetCalculatedMinValue(), fBarGapPercent);
			Marker3DStratumStackCoop marker3DSegment
				= new Marker3DStratumStackCoop(pt3DOriginPoint, 1.0F, (float) ctx.YAxis3D.GetCalculatedMaxValue(), fBarWidthPercent, singleFileCoop.GetSingleFileStratumStackCoop());

			//	first pass to get the total value
			float fCumulativeValue1 = 0.0F;
			// Each end has its own total, because the series values at X and at X+1 differ.
			float fCumulativeValue2 = 0.0F;
			foreach (SeriesDrawing seriesDrawing in reconciledList)
			{
				int iSorted1stDataPoint = ctx.XAxis3D.GetSortedDataPoint(X);
				int iSorted2ndDataPoint = ctx.XAxis3D.GetSortedDataPoint(X + 1);

				bool bNotVisible1stDataPt = !seriesDrawing.IsDataPointVisible(iSorted1stDataPoint);
				bool bNotVisible2ndDataPt = !seriesDrawing.IsDataPointVisible(iSorted2ndDataPoint);
				float fY1 = bNotVisible1stDataPt ? 0.0F : (float) Math.Max(0.0, seriesDrawing.GetSeries().GetValue(SeriesComponent.Y, iSorted1stDataPoint));
				float fY2 = bNotVisible2ndDataPt ? 0.0F : (float) Math.Max(0.0, seriesDrawing.GetSeries().GetValue(SeriesComponent.Y, iSorted2ndDataPoint));

				fCumulativeValue1 += fY1;
				fCumulativeValue2 += fY2;
			}

			// If the total at either end is 0, no strata are added and null is returned, which
			// also keeps the division below from ever dividing by zero.
			if (fCumulativeValue1 > 0.0F && fCumulativeValue2 > 0.0F)	//	second pass to build up the strata only when there is a positive value for area stacked
			{
				for (int i = 0; i < reconciledList.Count; i++)
				{
					SeriesDrawing seriesDrawing = (SeriesDrawing) reconciledList[i];
					int iSorted1stDataPoint = ctx.XAxis3D.GetSortedDataPoint(X);
					int iSorted2ndDataPoint = ctx.XAxis3D.GetSortedDataPoint(X + 1);

					bool bNotVisible1stDataPt = !seriesDrawing.IsDataPointVisible(iSorted1stDataPoint);
					bool bNotVisible2ndDataPt = !seriesDrawing.IsDataPointVisible(iSorted2ndDataPoint);
					float fY1Raw = bNotVisible1stDataPt ? 0.0F : (float) Math.Max(0.0, seriesDrawing.GetSeries().GetValue(SeriesComponent.Y, iSorted1stDataPoint));
					float fY2Raw = bNotVisible2ndDataPt ? 0.0F : (float) Math.Max(0.0, seriesDrawing.GetSeries().GetValue(SeriesComponent.Y, iSorted2ndDataPoint));
					// For example, values 1 and 3 at X give a total of 4 and shares of 25 and 75.
					// Hidden and negative values become 0, exactly as in the first pass, so the
					// shares always add up to 100.
					float fY1 = fY1Raw / fCumulativeValue1 * 100.0F;
					float fY2 = fY2Raw / fCumulativeValue2 * 100.0F;

					// A series with a 0 share at both ends adds no stratum.
					if (fY1 > 0.0F || fY2 > 0.0)
					{
						Marker3DStratumCoop marker3DStratumCoop = new Marker3DStratumCoop(seriesDrawing, iSorted1stDataPoint);
						marker3DSegment.AddStratum(marker3DStratumCoop, fY1, fY2, AxisOrientation.xAxis, i);
					}
				}
			}

			// Null is returned when no strata were added, and the caller treats it as a break in
			// the run.
			if (0 == marker3DSegment.GetLogicalStrataCount())
				marker3DSegment = null;

			return marker3DSegment;
		}

		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			// The percent-area icon is returned whatever seriesMarkerType is passed.
			MarkerIconBase markerIcon = new MarkerIconAreaPercent(legendObjPtr);

			return markerIcon;
		}
	}
}
