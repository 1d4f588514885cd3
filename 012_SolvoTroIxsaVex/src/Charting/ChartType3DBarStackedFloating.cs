/*
 * Builds floating stacked bars in 3D. For each X, the first reconciled series sets the height at
 * which the stack starts, and the remaining series stack above it as strata. The vertical and
 * horizontal classes share this stack construction. The horizontal variant builds the vertical
 * layout first and then flips it so X runs downward, using horizontal axis scaling.
 */
using System;
using System.Drawing;
using SolvoTro.IxsaVex.Engine3D;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// ChartType3DBarStackedFloating encapsulates a floating vertical bar stacked chart in 3D.
	/// </summary>
	
	[CLSCompliant(true)]
	internal class ChartType3DBarStackedFloating : ChartType3DBarStacked
	{
		public ChartType3DBarStackedFloating() : base()
		{
		}

		public override ChartType GetChartType()
		{
			return ChartType.BarStackedFloating3D;
		}

		protected override Marker3DStackedStratum ConstructStackAndItsStrata(ref ChartGenerationContext ctx, int X, Marker3DSingleFile Parent)
		{
			float relativeGapX = (float) (0.5 * ctx.XAxis3D.BarGap / 100.0);
			float relativeGapZ = (float) (0.5 * ctx.ZAxis3D.BarGap / 100.0);

			float Width = 1.0F - 2 * relativeGapX;
			float Depth = 1.0F - 2 * relativeGapZ;
			Marker3DStackedStratum ret = null;

			int iXSorted = ctx.XAxis3D.GetSortedDataPoint(X);
			SeriesDrawingCollection seriesSortedList = ctx.SeriesDrawingList.FetchAllReconciledSeriesDrawingObjects(); // ascending
			for(int i = 0; i < seriesSortedList.Count; i++)
			{
				SeriesDrawing s = (SeriesDrawing) seriesSortedList[i];
				bool bIsDataPointVisible = s.IsDataPointVisible(iXSorted);
				float yValue = bIsDataPointVisible ? (float) Math.Max(0, (double) s.GetSeries().GetValue(SeriesComponent.Y, iXSorted)) : 0.0F;
				// The first series is not drawn as a stratum; its clamped value only lifts the
				// stack's base. For example, values 10, 5 and 3 give a stack that starts at 10 and
				// holds strata of 5 and 3, ending at 18.
				if(i == 0)
				{
					// the first series defines the base level of the stack
					Pt3D CornerOrigin = new Pt3D(X + relativeGapX, yValue, relativeGapZ);
					ret = new Marker3DStackedStratum(CornerOrigin, Width, (float) ctx.YAxis3D.GetCalculatedMaxValue(), Depth);
				}
				else
				{
					// Later series that are hidden or not positive add nothing to the stack.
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
			MarkerIconBase ret = new MarkerIconBarFloating(legendObjPtr);

			return ret;
		}
	}

	[CLSCompliant(true)]
	internal class ChartType3DBarStackedFloatingHorz : ChartType3DBarStackedFloating
	{
		public ChartType3DBarStackedFloatingHorz() : base()
		{
		}

		public override ChartType GetChartType()
		{
			return ChartType.BarStackedFloating3DHorizontal;
		}

		protected override void GenerateGridDrawingObjects3D(ref ChartGenerationContext ctx, out Marker3DSingleFile marker3DSingleFileCage)
		{
			// The flip needs the cage built by the base call, so it must come after it. The
			// context flag records the flip for later stages.
			base.GenerateGridDrawingObjects3D(ref ctx, out marker3DSingleFileCage); // do default processing
			ctx.IsFlipXYWithXDown = true;
			marker3DSingleFileCage.FlipXYWithXDown(ctx.XExtentMax);			
		}

		protected override void SetAxisScalingFactor(ref ChartGenerationContext ctx, ref RectangleF rectViewport, out Pt3D ptScale)
		{
			// The horizontal layout needs the horizontal default axis scaling instead of the
			// vertical one.
			SetAxisScalingFactorHorzDefault(ref ctx, ref rectViewport, out ptScale);
		}

		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			MarkerIconBase ret = new MarkerIconBarFloatingHoriz(legendObjPtr);

			return ret;
		}
	}
}
