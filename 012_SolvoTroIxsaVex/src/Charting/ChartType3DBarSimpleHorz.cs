/*
 * Makes the clustered 3D bar chart horizontal. It builds the same clusters as
 * ChartType3DBarSimple, then flips the finished cage so that X runs downward, and it swaps in the
 * default horizontal scaling and the horizontal bar icon.
 */
using System;

using SolvoTro.IxsaVex;
using SolvoTro.IxsaVex.Engine3D;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for ChartType3DBarSimpleHorz.
	/// </summary>
	[CLSCompliant(true)]
	public class ChartType3DBarSimpleHorz : ChartType3DBarSimple
	{
		public ChartType3DBarSimpleHorz()
		{
		}

		public override ChartType GetChartType()
		{
			return ChartType.BarSimple3DHorizontal;
		}

		protected override void GenerateGridDrawingObjects3D(ref ChartGenerationContext ctx, out Marker3DSingleFile marker3DSingleFileCage)
		{
			base.GenerateGridDrawingObjects3D(ref ctx, out marker3DSingleFileCage);
			// The flag is set only after the base build, so it does not affect cluster
			// construction. The flip uses XExtentMax, so it has to run after the cage is complete.
			ctx.IsFlipXYWithXDown = true;
			marker3DSingleFileCage.FlipXYWithXDown(ctx.XExtentMax);
		}

		protected override void SetAxisScalingFactor(ref ChartGenerationContext ctx, ref System.Drawing.RectangleF rectViewport, out Pt3D ptScale)
		{
			SetAxisScalingFactorHorzDefault(ref ctx, ref rectViewport, out ptScale);
		}

		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			MarkerIconBase markerIcon = new MarkerIconBarHoriz(legendObjPtr);

			return markerIcon;
		}
	}
}
