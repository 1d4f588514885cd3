/*
 * Builds a 3D area chart in which each reconciled series becomes its own tape, with each tape in
 * its own section of a cage that is created along the z axis. GenerateGridDrawingObjects3D makes
 * the cage and hands each series, in list order, to ConstructSeriesAndItsTape. That method fills
 * the series' tape with one segment for each pair of consecutive visible data points, sloping from
 * the first point's Y to the second's. Segments that have visible neighbours hide their inner side
 * walls and mark their edges as shared, so a run of visible points forms one continuous surface.
 */
using System;
using System.Collections;

using SolvoTro.IxsaVex;
using SolvoTro.IxsaVex.Engine3D;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for ChartType3DArea.
	/// </summary>
	[CLSCompliant(true)]
	public class ChartType3DArea : ChartType3DZSeries
	{
		public ChartType3DArea()
		{
			
		}

		public override ChartType GetChartType()
		{
			return ChartType.Area3D;
		}

		public override MarkerType GetDefaultMarkerType()
		{
			return MarkerType.Area;
		}

		/// <summary>
		/// Only the chart's own marker type and the area marker are accepted; every other marker
		/// type returns false.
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
		/// The base reconciliation runs first and is then overridden: X is set not to be gap
		/// aligned, and Z keeps one gap-aligned slot. An axis missing from the map is skipped.
		/// </summary>
		public override void ReconcileAxisProperties(Hashtable axisMap)
		{
			base.ReconcileAxisProperties(axisMap);

			Axis3DX axisX = (Axis3DX) axisMap[AxisTypes.X3D];

			if (null != axisX)
			{
				axisX.IsGapAligned = false;
			}

			Axis3DZ axisZ = (Axis3DZ) axisMap[AxisTypes.Z3D];

			if (null != axisZ)
			{
				axisZ.IsGapAligned = true;
			}
		}

		protected override void GenerateGridDrawingObjects3D(ref ChartGenerationContext ctx, out Marker3DSingleFile marker3DSingleFileCage)
		{
			marker3DSingleFileCage = CreateCage(ref ctx, AxisOrientation.zAxis);
			// iSection counts only the reconciled series, matching the section count passed
			// along.
			int iSection = 0;
			SeriesDrawingCollection reconciledSeriesDrawingList = ctx.SeriesDrawingList.FetchAllReconciledSeriesDrawingObjects();
			Marker3DSingleFile marker3DSingleFileSeriesTape;
			foreach (SeriesDrawing seriesDrawing in reconciledSeriesDrawingList)
			{
				marker3DSingleFileSeriesTape = ConstructSeriesAndItsTape(ref ctx, seriesDrawing, iSection, reconciledSeriesDrawingList.Count, marker3DSingleFileCage);
				// The tape is attached to the cage even when none of its data point pairs were
				// visible.
				marker3DSingleFileCage.Add(marker3DSingleFileSeriesTape);
				iSection++;
			}
		}

		/// <summary>
		/// Builds one series' tape and returns it to the caller, which adds it to the cage. The
		/// loop reads point i and point i+1, so the last step starts at iLastDataPoint - 1.
		/// </summary>
		Marker3DSingleFile ConstructSeriesAndItsTape(ref ChartGenerationContext ctx, SeriesDrawing seriesDrawing, int iSection,
			int iTotalSections, Marker3DSingleFile singleFileCage)
		{
			// The tape is sub-section iSection of a cage divided into (int) ctx.ZExtent sections,
			// laid out along x.
			Marker3DSingleFileStratumCoop marker3DSingleFileSeriesTape = singleFileCage.CreateSubordindateSection(iSection, (int) ctx.ZExtent, AxisOrientation.xAxis, 1);

			int iFirstDataPoint, iLastDataPoint, iIncrement;

			seriesDrawing.CalcDataPointRange(ctx.StartDataPoint, ctx.EndDataPoint, out iFirstDataPoint, out iLastDataPoint, out iIncrement);

			// BarGap is a percentage split between the two sides. BarGap 20 gives fBarGapPercent
			// 0.1 and fBarWidthPercent 0.8, so a segment fills z from 0.1 to 0.9 of its unit slot.
			float fBarGapPercent = (float) ((0.5 * ctx.ZAxis3D.BarGap) / 100.0);
			float fBarWidthPercent = 1.0F - 2 * fBarGapPercent;

			//	index i below represents the position (on x-axis) of the first data point, and index i+1 represents that of the second
			for (int i = iFirstDataPoint; i < iLastDataPoint; i++)
			{
				// The loop index is an on-axis position; GetSortedDataPoint maps it to the data
				// index that is actually read, so the values follow the X axis sort order.
				int iSorted1stDataPoint = ctx.XAxis3D.GetSortedDataPoint(i);
				int iSorted2ndDataPoint = ctx.XAxis3D.GetSortedDataPoint(i + 1);

				bool bVisible1stDataPt = seriesDrawing.IsDataPointVisible(iSorted1stDataPoint);
				bool bVisible2ndDataPt = seriesDrawing.IsDataPointVisible(iSorted2ndDataPoint);

				if (bVisible1stDataPt && bVisible2ndDataPt) //	Draw only those settings whose two consecutive data points are visible
				{
					float fBottomPrime = marker3DSingleFileSeriesTape.OriginPoint.Y;
					// x is shifted by XExtentMin so that the first on-screen position starts at 0
					// in the tape. z starts at the gap, which centres the segment in depth.
					Pt3D pt3DOrigin = new Pt3D(i-ctx.XExtentMin, fBottomPrime, fBarGapPercent);
					// A unit width along x spans exactly from point i to point i+1. The height is
					// the full tape height.
					Marker3DStratumStackCoop marker3DSegment = new Marker3DStratumStackCoop(pt3DOrigin, 1.0F,
						marker3DSingleFileSeriesTape.Height, fBarWidthPercent,
						marker3DSingleFileSeriesTape.GetSingleFileStratumStackCoop());
					marker3DSegment.EnableInteriors(true);

					// A left neighbour exists only after the first step, and a right neighbour
					// only before the last step; each also needs its neighbouring point to be
					// visible.
					bool bIsNeighborLeftConsistent = i > iFirstDataPoint;
					bIsNeighborLeftConsistent = bIsNeighborLeftConsistent && seriesDrawing.IsDataPointVisible(i - 1);

					bool bIsNeighborRightConsistent = i < iLastDataPoint - 1;
					bIsNeighborRightConsistent = bIsNeighborRightConsistent && seriesDrawing.IsDataPointVisible(i + 2);

					marker3DSegment.IncludeSurface(Surface.Left, !bIsNeighborLeftConsistent);
					marker3DSegment.IncludeSurface(Surface.Right, !bIsNeighborRightConsistent);

					marker3DSegment.SetSharedEdge(Edge.BottomRight, bIsNeighborRightConsistent);
					marker3DSegment.SetSharedEdge(Edge.BottomLeft, bIsNeighborLeftConsistent);
					marker3DSegment.SetSharedEdge(Edge.BackLeft, bIsNeighborLeftConsistent);
					marker3DSegment.SetSharedEdge(Edge.BackRight, bIsNeighborRightConsistent);
					marker3DSegment.SetSharedEdge(Edge.FrontRight, bIsNeighborRightConsistent);
					marker3DSegment.SetSharedEdge(Edge.FrontLeft, bIsNeighborLeftConsistent);

					// AddStratum takes heights measured from the tape bottom. For example, a
					// bottom of 2 with values 3 and 5 gives a slope from 1 to 4.
					float fY1 = (float) seriesDrawing.GetSeries().GetValue(SeriesComponent.Y, iSorted1stDataPoint);
					float fY2 = (float) seriesDrawing.GetSeries().GetValue(SeriesComponent.Y, iSorted2ndDataPoint);

					Marker3DStratumCoop marker3DStratumCoop = new Marker3DStratumCoop(seriesDrawing, iSorted1stDataPoint);
					marker3DSegment.AddStratum(marker3DStratumCoop, fY1 - fBottomPrime, fY2 - fBottomPrime, AxisOrientation.xAxis, 0);

					marker3DSingleFileSeriesTape.AddRelative(marker3DSegment, AxisOrientation.yAxis);
				}
			}

			return marker3DSingleFileSeriesTape;
		}

		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			// The area icon is returned whatever seriesMarkerType is passed.
			MarkerIconBase markerIcon = new MarkerIconArea(legendObjPtr);

			return markerIcon;
		}
	}
}
