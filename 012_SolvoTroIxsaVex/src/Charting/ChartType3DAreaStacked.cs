/*
 * Builds a 3D stacked area chart in which all reconciled series share one tape along x. Each x
 * step becomes a single stack holding one stratum for each series that has a positive value at
 * either end. GenerateGridDrawingObjects3D walks the steps, gets each stack from
 * ConstructStackAndItsStrata and joins it to the previous one by hiding the shared wall and
 * marking the edges between them as shared. A step with nothing to draw yields null, which breaks
 * the run, so the next stack keeps its left wall.
 */
using System;

using SolvoTro.IxsaVex;
using SolvoTro.IxsaVex.Engine3D;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for ChartType3DAreaStacked.
	/// </summary>
	[CLSCompliant(true)]
	public class ChartType3DAreaStacked : ChartType3DZStacked
	{
		public ChartType3DAreaStacked()
		{
			
		}

		public override ChartType GetChartType()
		{
			return ChartType.AreaStacked3D;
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
		public override void ReconcileAxisProperties(System.Collections.Hashtable axisMap)
		{
			base.ReconcileAxisProperties(axisMap);

			Axis3DX axisX = (Axis3DX) axisMap[AxisTypes.X3D];

			if (null != axisX)
			{
				axisX.IsGapAligned = false;
			}
		}

		protected override void GenerateGridDrawingObjects3D(ref ChartGenerationContext ctx, out Marker3DSingleFile marker3DSingleFileCage)
		{
			marker3DSingleFileCage = CreateCage(ref ctx, AxisOrientation.xAxis);

			SeriesDrawingCollection reconciledSeriesDrawingList = ctx.SeriesDrawingList.FetchAllReconciledSeriesDrawingObjects();
			// This single tape matches the cage in size and has one stratum slot for each
			// reconciled series.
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

				// A null segment adds nothing to the tape and leaves no neighbour for the next
				// step.
				if (null != marker3DSegment)
				{
					marker3DSingleFileCageSeriesTape.Add(marker3DSegment);
					bool bIsNeighborLeftConsistent = null != marker3DSegmentPrev;

					marker3DSegment.IncludeSurface(Surface.Left, !bIsNeighborLeftConsistent);
					marker3DSegment.SetSharedEdge(Edge.BottomLeft, bIsNeighborLeftConsistent);
					marker3DSegment.SetSharedEdge(Edge.BackLeft, bIsNeighborLeftConsistent);
					marker3DSegment.SetSharedEdge(Edge.FrontLeft, bIsNeighborLeftConsistent);

					// The previous stack loses its right wall only once a right neighbour exists,
					// so the last stack of a run keeps its right wall.
					if (null != marker3DSegmentPrev)
					{
						marker3DSegmentPrev.IncludeSurface(Surface.Right, false);
						marker3DSegmentPrev.SetSharedEdge(Edge.BottomRight, true);
						marker3DSegmentPrev.SetSharedEdge(Edge.BackRight, true);
						marker3DSegmentPrev.SetSharedEdge(Edge.FrontRight, true);
					}
				}

				// This is assigned even when the segment is null, so a gap resets the
				// left-neighbour check for the next step.
				marker3DSegmentPrev = marker3DSegment;	//	stack of beams previously processed
			}
		}

		/// <summary>
		/// Builds the stack spanning from step X to X+1. Its origin is at the Y axis calculated
		/// minimum, its height is the calculated maximum, and its depth is centred by the Z bar
		/// gap. Each series adds a stratum that slopes from its value at X to its value at X+1,
		/// passing its index i in the list.
		/// </summary>
		Marker3DStratumStackCoop ConstructStackAndItsStrata(ref ChartGenerationContext ctx, SeriesDrawingCollection reconciledList,
			int X, Marker3DSingleFileStratumCoop singleFileCoop)
		{
			float fBarGapPercent = (float) ((0.5 * ctx.ZAxis3D.BarGap) / 100.0);
			float fBarWidthPercent = 1.0F - 2 * fBarGapPercent;

			Pt3D pt3DOriginPoint = new Pt3D(X, (float) ctx.YAxis3D.GetCalculatedMinValue(), fBarGapPercent);
			Marker3DStratumStackCoop marker3DSegment
				= new Marker3DStratumStackCoop(pt3DOriginPoint, 1.0F, (float) ctx.YAxis3D.GetCalculatedMaxValue(), fBarWidthPercent, singleFileCoop.GetSingleFileStratumStackCoop());

			for (int i = 0; i < reconciledList.Count; i++)
			{
				SeriesDrawing seriesDrawing = (SeriesDrawing) reconciledList[i];
				int iSorted1stDataPoint = ctx.XAxis3D.GetSortedDataPoint(X);
				int iSorted2ndDataPoint = ctx.XAxis3D.GetSortedDataPoint(X + 1);

				bool bNotVisible1stDataPt = !seriesDrawing.IsDataPointVisible(iSorted1stDataPoint);
				bool bNotVisible2ndDataPt = !seriesDrawing.IsDataPointVisible(iSorted2ndDataPoint);
				// Hidden points and negative values both count as 0. For example, values -2 and 4
				// give a stratum from 0 to 4.
				float fY1 = bNotVisible1stDataPt ? 0.0F : (float) Math.Max(0.0, seriesDrawing.GetSeries().GetValue(SeriesComponent.Y, iSorted1stDataPoint));
				float fY2 = bNotVisible2ndDataPt ? 0.0F : (float) Math.Max(0.0, seriesDrawing.GetSeries().GetValue(SeriesComponent.Y, iSorted2ndDataPoint));

				// A series that is 0 at both ends adds no stratum.
				if (fY1 > 0.0F || fY2 > 0.0)
				{
					Marker3DStratumCoop marker3DStratumCoop = new Marker3DStratumCoop(seriesDrawing, iSorted1stDataPoint);
					marker3DSegment.AddStratum(marker3DStratumCoop, fY1, fY2, AxisOrientation.xAxis, i);
				}
			}

			// Null is returned when no series added a stratum, and the caller treats it as a break
			// in the run.
			if (0 == marker3DSegment.GetLogicalStrataCount())
				marker3DSegment = null;

			return marker3DSegment;
		}

		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			// The stacked-area icon is returned whatever seriesMarkerType is passed.
			MarkerIconBase markerIcon = new MarkerIconAreaStacked(legendObjPtr);

			return markerIcon;
		}
	}
}
