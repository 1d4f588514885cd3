/*
 * Draws stacked bars horizontally. It reuses the vertical stacked-bar construction, then flips the
 * cage so X runs downward, and swaps in horizontal axis scaling and legend icon.
 */
using System;
using System.Drawing;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// ChartType3DBarStackedHorz encapsulates a horizontal bar stacked chart in 3D.
	/// </summary>
	[CLSCompliant(true)]
	internal class ChartType3DBarStackedHorz : ChartType3DBarStacked
	{
		public ChartType3DBarStackedHorz() : base()
		{
		}

		public override ChartType GetChartType()
		{
			return ChartType.BarStacked3DHorizontal;
		}

		protected override void GenerateGridDrawingObjects3D(ref ChartGenerationContext ctx, out Marker3DSingleFile marker3DSingleFileCage)
		{
			// The flip works on the finished cage, so it must follow the base call.
			// IsFlipXYWithXDown tells later stages that the axes are swapped.
			base.GenerateGridDrawingObjects3D(ref ctx, out marker3DSingleFileCage); // do default processing
			ctx.IsFlipXYWithXDown = true;
			marker3DSingleFileCage.FlipXYWithXDown(ctx.XExtentMax);			
		}

		protected override void SetAxisScalingFactor(ref ChartGenerationContext ctx, ref RectangleF rectViewport, out Pt3D ptScale)
		{
			// Uses the horizontal default scaling so the scaling matches the flipped layout.
			SetAxisScalingFactorHorzDefault(ref ctx, ref rectViewport, out ptScale);
		}

		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			MarkerIconBase ret = new MarkerIconBarStackedHoriz(legendObjPtr);

			return ret;
		}
	}
}
