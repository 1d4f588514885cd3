/*
 * Builds clustered bars in 3D, placing each reconciled series in its own row along Z. Each series
 * gets a subordinate section of a Z-oriented cage. Within that section, every visible data point
 * becomes a bar running from a baseline to the point's value. Both the X and Z axes are
 * gap-aligned so bars sit between grid lines. The horizontal class builds the same structure, then
 * flips it and uses horizontal scaling.
 */
using System;
using System.Collections;
using System.Drawing;
using SolvoTro.IxsaVex.Engine3D;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// ChartType3DBarZCluster encapsulates a vertical bar cluster chart in 3D.
	/// </summary>
	[CLSCompliant(true)]
	public class ChartType3DBarZCluster : ChartType3DZSeries
	{
		public ChartType3DBarZCluster() : base()
		{
		}

		public override ChartType GetChartType()
		{
			return ChartType.BarZCluster3D;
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
				case MarkerType.CurChartType: ret = true; break;
				// Only CurChartType and Bar are accepted; every other marker type returns false.
				case MarkerType.Bar: ret = true; break;
			}

			return ret;
		}

		public override void ReconcileAxisProperties(Hashtable axisMap)
		{
			base.ReconcileAxisProperties(axisMap); // do default processing

			Axis3DX axisDX = (Axis3DX) axisMap[AxisTypes.X3D];
			// chart types with 'bars' need to be gap-justified
			if(axisDX != null)
				axisDX.IsGapAligned = true;
			// Gap alignment is also set on Z, because each series occupies its own Z slot.
			Axis3DZ axisDZ = (Axis3DZ) axisMap[AxisTypes.Z3D];
			if(axisDZ != null)
				axisDZ.IsGapAligned = true;
		}

		protected override void GenerateGridDrawingObjects3D(ref ChartGenerationContext ctx, out Marker3DSingleFile marker3DSingleFileCage)
		{
			// A Z-oriented cage lays out one section per series.
			marker3DSingleFileCage = CreateCage(ref ctx, AxisOrientation.zAxis);

			// i counts only reconciled series, so section indices stay consecutive even when some
			// series are skipped.
			int i = 0;
			foreach(SeriesDrawing s in ctx.SeriesDrawingList) 
			{
				if(s.IsReconciled)
				{
					Marker3DSingleFile marker3DSingleFileSeriesAndItsBars = ConstructSeriesAndItsBars(ref ctx, s, i, marker3DSingleFileCage);
					marker3DSingleFileCage.Add(marker3DSingleFileSeriesAndItsBars);
					i++;
				}
			}
		}

		private Marker3DSingleFile ConstructSeriesAndItsBars(ref ChartGenerationContext ctx, SeriesDrawing seriesDrawing, int iSection, Marker3DSingleFile Parent)
		{
			// The section is slot iSection out of ctx.ZExtent, and the bars inside it are arranged
			// along X.
			Marker3DSingleFile ret = Parent.CreateSubordindateSection(iSection, (int) ctx.ZExtent, AxisOrientation.xAxis);

			int iStartPt, iEndPt, iStride;
			seriesDrawing.CalcDataPointRange(ctx.StartDataPoint, ctx.EndDataPoint, out iStartPt, out iEndPt, out iStride);

			float relativeGapX = (float) (0.5 * ctx.XAxis3D.BarGap / 100.0);
			float relativeGapZ = (float) (0.5 * ctx.ZAxis3D.BarGap / 100.0);

			float Width = 1.0F - 2 * relativeGapX;
			float Depth = 1.0F - 2 * relativeGapZ;

			// The baseline is chosen from the Y extent. If YExtentMin is 5, bars start at 5. If
			// YExtentMax is -3, bars hang from -3. If the extent spans zero, the baseline is 0.
			float Origin = (ctx.YExtentMin > 0.0F) ? ctx.YExtentMin : ctx.YExtentMax < 0.0F ? ctx.YExtentMax : 0.0F;

			for(int j = iStartPt; j <= iEndPt; j++) 
			{
				int iXSorted = ctx.XAxis3D.GetSortedDataPoint(j);
				if(seriesDrawing.IsDataPointVisible(iXSorted))
				{
					float value = (float) seriesDrawing.GetSeries().GetValue(SeriesComponent.Y, iXSorted);
					// X is measured from XExtentMin and shifted by the gap, so the first plotted
					// point starts near 0.
					float X = j - ctx.XExtentMin + relativeGapX;
					Pt3D CornerOrigin = new Pt3D(X, Math.Min(Origin, value), relativeGapZ);
					// Math.Min and Math.Abs make bars below the baseline extend downward. For
					// example, value -4 with baseline 0 gives a corner at -4 and a height of 4.
					Marker3DBar bar = new Marker3DBar(CornerOrigin, Width, Math.Abs(value - Origin), Depth, seriesDrawing, iXSorted);
					ret.AddRelative(bar, AxisOrientation.yAxis);
				}
			}

			return ret;
		}
		
		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			MarkerIconBase ret = new MarkerIconBar(legendObjPtr);

			return ret;
		}
	}

	/// <summary>
	/// ChartType3DBarZClusterHorz encapsulates a horizontal bar cluster chart in 3D.
	/// </summary>
	[CLSCompliant(true)]
	public class ChartType3DBarZClusterHorz : ChartType3DBarZCluster
	{
		public ChartType3DBarZClusterHorz() : base()
		{
		}

		public override ChartType GetChartType()
		{
			return ChartType.BarZCluster3DHorizontal;
		}

		protected override void GenerateGridDrawingObjects3D(ref ChartGenerationContext ctx, out Marker3DSingleFile marker3DSingleFileCage)
		{
			// The flip needs the cage from the base call, so it must follow it.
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
			MarkerIconBase ret = new MarkerIconBarHoriz(legendObjPtr);

			return ret;
		}
	}
}
