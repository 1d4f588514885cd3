/*
 * Builds a 3D vertical stacked-bar chart. For each X data point in the computed range, one stack
 * is built whose strata are the positive, visible Y values of the reconciled series. Stacks that
 * end up with at least one stratum are added to a cage laid out along X. Axis reconciliation marks
 * the X axis as gap-aligned. Series reconciliation turns off labels and prime-axis mapping for bar
 * markers before the base processing runs. Subclasses change how a single stack is built by
 * overriding ConstructStackAndItsStrata.
 */
using System;
using System.Collections;
using SolvoTro.IxsaVex.Engine3D;
using SolvoTro.IxsaVex.Diagnostics;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// ChartType3DBarStacked encapsulates a vertical bar stacked chart in 3D.
	/// </summary>
	[CLSCompliant(true)]
	internal class ChartType3DBarStacked : ChartType3DZStacked
	{
		public ChartType3DBarStacked() : base()
		{
		}

		public override ChartType GetChartType()
		{
			return ChartType.BarStacked3D;
		}

		public override MarkerType GetDefaultMarkerType()
		{
			return MarkerType.Bar;
		}

		public override bool CanMarkerCoexist(MarkerType markerType)
		{
			bool ret = false;

			switch(markerType)
			{
				// Only CurChartType and Bar return true; every other marker type falls through and
				// returns false.
				case MarkerType.CurChartType: ret = true; break;
				case MarkerType.Bar: ret = true; break;
			}

			return ret;
		}

		public override void ReconcileAxisProperties(Hashtable axisMap)
		{
			base.ReconcileAxisProperties(axisMap); // do default processing

			// The Hashtable indexer yields null when there is no X3D entry, so the null check
			// leaves such maps unchanged.
			Axis3DX axisDX = (Axis3DX) axisMap[AxisTypes.X3D];
			// stacked chart types need to be gap-justified
			if(axisDX != null)
				axisDX.IsGapAligned = true;
		}

		public override void ReconcileSeriesDrawingProperties(SeriesDrawing seriesDrawing)
		{
			try
			{
				// set the default marker type, if not specified
				if(MarkerType.Bar == seriesDrawing.MarkerType || (int) MarkerType.CurChartType == (int) seriesDrawing.MarkerType)
				{
					// Reached only for Bar or CurChartType markers; other marker types go straight
					// to the base call unchanged.
					seriesDrawing.MarkerLabelsOn = false;
					seriesDrawing.MapToXPrime = false;
					seriesDrawing.MapToYPrime = false;
				}

				// The base call runs after the resets above. An exception anywhere in the try
				// block is swallowed, so any settings made before the failure stay applied.
				base.ReconcileSeriesDrawingProperties(seriesDrawing);
			}
			catch(Exception)
			{}
		}

		/// <summary>
		/// Overridable factory that lets subclasses supply a different stacked-bar series marker.
		/// </summary>
		protected virtual SeriesMarker2DBarStacked AllocateStackedBarSeriesMarker(Grid grid, SeriesDrawing seriesDrawing, Hashtable axisMap, int nthSeries, int totalSeries)
		{
			return new SeriesMarker2DBarStacked(grid, seriesDrawing, axisMap, nthSeries, totalSeries);
		}

		protected override void GenerateGridDrawingObjects3D(ref ChartGenerationContext ctx, out Marker3DSingleFile marker3DSingleFileCage)
		{
			marker3DSingleFileCage = CreateCage(ref ctx, AxisOrientation.xAxis);

			int iStartPt, iEndPt, iStride;
			// The loop below visits every index from iStartPt to iEndPt inclusive.
			CalcDataPointRange(ctx.StartDataPoint, ctx.EndDataPoint, ctx.XAxis3D.GetTotalDataPoints(), out iStartPt, out iEndPt, out iStride);
			for(int X = iStartPt; X <= iEndPt; X++) 
			{
				Marker3DStackedStratum stackStratum = ConstructStackAndItsStrata(ref ctx, X, marker3DSingleFileCage);
				// A stack has no strata when every series is hidden, zero or negative at this X;
				// such stacks are not added to the cage.
				if(stackStratum.GetLogicalStrataCount() > 0)
					marker3DSingleFileCage.Add(stackStratum);
			}
		}

		protected virtual Marker3DStackedStratum ConstructStackAndItsStrata(ref ChartGenerationContext ctx, int X, Marker3DSingleFile Parent)
		{
			// BarGap is a percentage, and half of it is taken off each side. With BarGap 20,
			// relativeGapX is 0.1 and Width is 0.8, so the bar spans X+0.1 to X+0.9.
			float relativeGapX = (float) (0.5 * ctx.XAxis3D.BarGap / 100.0);
			float relativeGapZ = (float) (0.5 * ctx.ZAxis3D.BarGap / 100.0);

			float Width = 1.0F - 2 * relativeGapX;
			float Depth = 1.0F - 2 * relativeGapZ;
			Pt3D CornerOrigin = new Pt3D(X + relativeGapX, (float) ctx.YAxis3D.GetCalculatedMinValue(), relativeGapZ);
			// The stack's base sits at the Y axis calculated minimum, and the axis calculated
			// maximum is passed as its height argument.
			Marker3DStackedStratum ret = new Marker3DStackedStratum(CornerOrigin, Width, (float) ctx.YAxis3D.GetCalculatedMaxValue(), Depth);

			// negative values are not stacked
			int iXSorted = ctx.XAxis3D.GetSortedDataPoint(X);
			foreach(SeriesDrawing s in ctx.SeriesDrawingList) 
			{
				if(s.IsReconciled)
				{
					bool bIsDataPointVisible = s.IsDataPointVisible(iXSorted);
					// Hidden points and negative values become 0 and are skipped, so only positive
					// values form strata, stacked in SeriesDrawingList order.
					float yValue = bIsDataPointVisible ? (float) Math.Max(0, (double) s.GetSeries().GetValue(SeriesComponent.Y, iXSorted)) : 0.0F;
					if(yValue > 0.0F)						
					{
						Marker3DStratum stratum = new Marker3DStratum(s, iXSorted);
						ret.AddStratum(stratum, yValue);
					}
				}
			}

			return ret;
		}

		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			MarkerIconBase ret = new MarkerIconBarStacked(legendObjPtr);

			return ret;
		}
	}
}
