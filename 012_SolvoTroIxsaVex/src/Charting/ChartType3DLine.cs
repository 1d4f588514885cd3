/*
 * Draws a 3D line chart as ribbons, one per reconciled series, placed in its own Z slot of a
 * Z-oriented cage. Between each pair of consecutive data points, it adds a tape segment whose two
 * ends sit at the two Y values. The X axis is not gap-aligned, so points fall on grid positions,
 * while the Z axis is gap-aligned so ribbons have gaps between them.
 */
using System;
using System.Collections;
using SolvoTro.IxsaVex.Engine3D;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// ChartType3DLine encapsulates a line chart in 3D.
	/// </summary>
	[CLSCompliant(true)]
	public class ChartType3DLine : ChartType3DZSeries
	{
		public ChartType3DLine() : base()
		{		
		}

		public override ChartType GetChartType()
		{
			return ChartType.Line3D;
		}

		public override MarkerType GetDefaultMarkerType()
		{
			return MarkerType.Line;
		}

		public override bool CanMarkerCoexist(MarkerType markerType)
		{
			bool ret = false;

			switch(markerType)
			{
				case MarkerType.CurChartType: ret = true; break;
				// Only CurChartType and Line are accepted; every other marker type returns false.
				case MarkerType.Line: ret = true; break;
			}

			return ret;
		}

		public override void ReconcileAxisProperties(Hashtable axisMap)
		{
			base.ReconcileAxisProperties(axisMap); // do default processing

			Axis3DX axisDX = (Axis3DX) axisMap[AxisTypes.X3D];
			// Lines join values at grid positions, so X gap alignment is turned off while Z keeps
			// it.
			if(axisDX != null)
				axisDX.IsGapAligned = false;
			Axis3DZ axisDZ = (Axis3DZ) axisMap[AxisTypes.Z3D];
			if(axisDZ != null)
				axisDZ.IsGapAligned = true;
		}

		protected override void GenerateGridDrawingObjects3D(ref ChartGenerationContext ctx, out Marker3DSingleFile marker3DSingleFileCage)
		{
			marker3DSingleFileCage = CreateCage(ref ctx, AxisOrientation.zAxis);

			int i = 0;
			foreach(SeriesDrawing s in ctx.SeriesDrawingList) 
			{
				if(s.IsReconciled)
				{
					Marker3DSingleFile marker3DSingleFileSeriesAndItsTape = ConstructSeriesAndItsTape(ref ctx, s, i, marker3DSingleFileCage);
					marker3DSingleFileCage.Add(marker3DSingleFileSeriesAndItsTape);
					i++;
				}
			}
		}

		private Marker3DSingleFile ConstructSeriesAndItsTape(ref ChartGenerationContext ctx, SeriesDrawing seriesDrawing, int iSection, Marker3DSingleFile Parent)
		{
			Marker3DSingleFile ret = Parent.CreateSubordindateSection(iSection, (int) ctx.ZExtent, AxisOrientation.xAxis);

			int iStartPt, iEndPt, iStride;
			seriesDrawing.CalcDataPointRange(ctx.StartDataPoint, ctx.EndDataPoint, out iStartPt, out iEndPt, out iStride);

			float relativeGapZ = (float) (0.5 * ctx.ZAxis3D.BarGap / 100.0);

			float Depth = 1.0F - 2 * relativeGapZ;

			// The loop stops before iEndPt because each step also reads point j+1. A range with a
			// single point produces no segments.
			for(int j = iStartPt; j < iEndPt; j++) 
			{
				int iXSorted0 = ctx.XAxis3D.GetSortedDataPoint(j + 0);
				int iXSorted1 = ctx.XAxis3D.GetSortedDataPoint(j + 1);
				bool bIsDataPointVisible0 = seriesDrawing.IsDataPointVisible(iXSorted0);
				bool bIsDataPointVisible1 = seriesDrawing.IsDataPointVisible(iXSorted1);
				// A segment is drawn only when both of its endpoints are visible, so a hidden
				// point breaks the line on both sides.
				if(bIsDataPointVisible0)
				{
					if(bIsDataPointVisible1)
					{
						float Origin = ret.OriginPoint.Y;
						Pt3D BackLeft = new Pt3D(j - ctx.XExtentMin, Origin, relativeGapZ);
						// Each segment spans exactly one X unit, from j to j+1 relative to
						// XExtentMin, and uses the section's origin and height.
						Marker3DStackedStratum stackST = new Marker3DStackedStratum(BackLeft, 1.0F, ret.Height, Depth);
						stackST.EnableInteriors(true);
						// The five surfaces listed here are excluded, so only the tape itself is
						// drawn, not a full box.
						stackST.IncludeSurface(Surface.Bottom, false);
						stackST.IncludeSurface(Surface.Back, false);
						stackST.IncludeSurface(Surface.Right, false);
						stackST.IncludeSurface(Surface.Front, false);
						stackST.IncludeSurface(Surface.Left, false);

						float point0 = (float) seriesDrawing.GetSeries().GetValue(SeriesComponent.Y, iXSorted0);
						float point1 = (float) seriesDrawing.GetSeries().GetValue(SeriesComponent.Y, iXSorted1);
						Marker3DStratumTape st = new Marker3DStratumTape(seriesDrawing, iXSorted0);
						// Both ends are given relative to the section origin. For example, with
						// origin 0 and values 2 and 5, the tape rises from 2 to 5 across the
						// segment.
						stackST.AddStratum(st, point0 - Origin, point1 - Origin, AxisOrientation.xAxis);
						ret.AddRelative(stackST, AxisOrientation.yAxis);
					}
				}
			}

			return ret;
		}

		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			MarkerIconBase ret = new MarkerIconLine(legendObjPtr);

			return ret;
		}
	}
}
