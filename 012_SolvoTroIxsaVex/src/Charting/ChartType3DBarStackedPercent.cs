/*
 * Builds 100-percent stacked bars in 3D. The Y axis range is set to 0..100 unless the user defined
 * the scale. Each stack converts its positive, visible values into shares of their total, so every
 * non-empty stack reaches 100. The horizontal class repeats the same axis-data and stack logic,
 * then flips the cage and uses horizontal scaling.
 */
using System;
using System.Drawing;
using SolvoTro.IxsaVex.Engine3D;
using SolvoTro.IxsaVex.Diagnostics;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// ChartType3DBarStackedPercent encapsulates a vertical bar stacked percent chart in 3D.
	/// </summary>
	[CLSCompliant(true)]
	internal class ChartType3DBarStackedPercent : ChartType3DBarStacked
	{
		public ChartType3DBarStackedPercent() : base()
		{
		}

		public override ChartType GetChartType()
		{
			return ChartType.BarStackedPercent3D;
		}

		public override void GetAxisData(AxisBase axis, SeriesDrawingCollection seriesDrawingList, int startDataPoint, int endDataPoint, 
			out double minValue, out double maxValue, out int points)
		{
			// Only the Y axis gets percent handling; every other axis uses the inherited
			// computation.
			if(AxisTypes.Y3D != axis.GetAxisType())
			{
				base.GetAxisData(axis, seriesDrawingList, startDataPoint, endDataPoint, out minValue, out maxValue, out points);
				return;
			}

			// The out parameters are assigned before the try block, so they hold defined values
			// even if an exception is swallowed.
			minValue = 0.0;
			maxValue = 0.0;						
			points = 0;

			try
			{
				// With a user-defined scale, minValue and maxValue stay at 0.0 as set above.
				if(((Axis3DY) axis).AxisScale != AxisScaleType.UserDefined)
				{
					minValue = 0.0;
					maxValue = 100.0;
				}

				foreach(SeriesDrawing s in seriesDrawingList)
				{
					// Only reconciled series whose marker fits this chart count. Each of them has
					// its prime-axis mapping reset, and points becomes the largest MaxDataPoints
					// among them.
					if(s.IsReconciled && CanMarkerCoexist(s.MarkerType))
					{		
						s.MapToXPrime = false; // set default
						s.MapToYPrime = false; // set default

						if(points < s.MaxDataPoints)
							points = s.MaxDataPoints;
					}
				}

				int iStartPt, iEndPt, iStride;
				CalcDataPointRange(startDataPoint, endDataPoint, points, out iStartPt, out iEndPt, out iStride);
			}
			catch(Exception)
			{}
		}

		protected override Marker3DStackedStratum ConstructStackAndItsStrata(ref ChartGenerationContext ctx, int X, Marker3DSingleFile Parent)
		{
			float relativeGapX = (float) (0.5 * ctx.XAxis3D.BarGap / 100.0);
			float relativeGapZ = (float) (0.5 * ctx.ZAxis3D.BarGap / 100.0);

			float Width = 1.0F - 2 * relativeGapX;
			float Depth = 1.0F - 2 * relativeGapZ;
			Pt3D CornerOrigin = new Pt3D(X + relativeGapX, (float) ctx.YAxis3D.GetCalculatedMinValue(), relativeGapZ);
			// The stack starts at the Y axis calculated minimum, as in the plain stacked chart.
			Marker3DStackedStratum ret = new Marker3DStackedStratum(CornerOrigin, Width, (float) ctx.YAxis3D.GetCalculatedMaxValue(), Depth);

			// sum all values for the ZAxis position with X.
			//
			// remember, value can be < 0.0; we are computing the total sum & would not
			// like negative values altering the total sum
			float faTotal = 0.0F;
			// Two passes are needed: the first finds the column total, and the second scales each
			// value by that total.
			int iXSorted = ctx.XAxis3D.GetSortedDataPoint(X);
			foreach(SeriesDrawing s in ctx.SeriesDrawingList) 
			{
				if(s.IsReconciled)
				{
					bool bIsDataPointVisible = s.IsDataPointVisible(iXSorted);
					float yValue = bIsDataPointVisible ? (float) Math.Max(0, (double) s.GetSeries().GetValue(SeriesComponent.Y, iXSorted)) : 0.0F;
					// Only positive values are summed, matching the filter used in the second
					// pass.
					if(yValue > 0.0F)						
						faTotal += yValue;
				}
			}

			foreach(SeriesDrawing s in ctx.SeriesDrawingList) 
			{
				if(s.IsReconciled)
				{
					bool bIsDataPointVisible = s.IsDataPointVisible(iXSorted);
					float yValue = bIsDataPointVisible ? (float) Math.Max(0, (double) s.GetSeries().GetValue(SeriesComponent.Y, iXSorted)) : 0.0F;
					if(yValue > 0.0F)						
					{
						// faTotal is positive whenever this line runs, because every value that
						// passes the check was also added to the total. For example, values 30, -5
						// and 10 give a total of 40 and strata of 75 and 25.
						float normYValue = (yValue/faTotal) * 100.0F; // normalize
						Marker3DStratum stratum = new Marker3DStratum(s, iXSorted);
						ret.AddStratum(stratum, normYValue);
					}
				}
			}

			return ret;
		}

		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			MarkerIconBase ret = new MarkerIconBarPercent(legendObjPtr);

			return ret;
		}
	}

	/// <summary>
	/// ChartType3DBarStackedPercentHorz encapsulates a horizontal bar stacked percent chart in 3D.
	/// </summary>
	[CLSCompliant(true)]
	internal class ChartType3DBarStackedPercentHorz : ChartType3DBarStackedPercent
	{
		public ChartType3DBarStackedPercentHorz() : base()
		{
		}

		public override ChartType GetChartType()
		{
			return ChartType.BarStackedPercent3DHorizontal;
		}

		protected override void GenerateGridDrawingObjects3D(ref ChartGenerationContext ctx, out Marker3DSingleFile marker3DSingleFileCage)
		{
			base.GenerateGridDrawingObjects3D(ref ctx, out marker3DSingleFileCage); // do default processing
			ctx.IsFlipXYWithXDown = true;
			// The flip must follow the base build, because it rearranges the cage that build
			// created.
			marker3DSingleFileCage.FlipXYWithXDown(ctx.XExtentMax);			
		}

		protected override void SetAxisScalingFactor(ref ChartGenerationContext ctx, ref RectangleF rectViewport, out Pt3D ptScale)
		{
			// Uses the horizontal default scaling so the scaling matches the flipped layout.
			SetAxisScalingFactorHorzDefault(ref ctx, ref rectViewport, out ptScale);
		}

		public override void GetAxisData(AxisBase axis, SeriesDrawingCollection seriesDrawingList, int startDataPoint, int endDataPoint, 
			out double minValue, out double maxValue, out int points)
		{
			// Non-Y axes use the inherited computation; the Y axis gets the same percent range as
			// the vertical class.
			if(AxisTypes.Y3D != axis.GetAxisType())
			{
				base.GetAxisData(axis, seriesDrawingList, startDataPoint, endDataPoint, out minValue, out maxValue, out points);
				return;
			}

			// These defaults are set before the try block, so the out parameters are assigned even
			// when an exception is swallowed.
			minValue = 0.0;
			maxValue = 0.0;						
			points = 0;

			try
			{
				if(((Axis3DY) axis).AxisScale != AxisScaleType.UserDefined)
				{
					minValue = 0.0;
					maxValue = 100.0;
				}

				foreach(SeriesDrawing s in seriesDrawingList)
				{
					if(s.IsReconciled && CanMarkerCoexist(s.MarkerType))
					{		
						s.MapToXPrime = false; // set default
						s.MapToYPrime = false; // set default

						if(points < s.MaxDataPoints)
							points = s.MaxDataPoints;
					}
				}

				int iStartPt, iEndPt, iStride;
				CalcDataPointRange(startDataPoint, endDataPoint, points, out iStartPt, out iEndPt, out iStride);
			}
			catch(Exception)
			{}
		}

		/// <summary>
		/// Gives the same result as the vertical version, but looks up the sorted data point
		/// through ctx.XAxis3D.GetSortedDataPoint(X) at each use instead of caching it.
		/// </summary>
		protected override Marker3DStackedStratum ConstructStackAndItsStrata(ref ChartGenerationContext ctx, int X, Marker3DSingleFile Parent)
		{
			float relativeGapX = (float) (0.5 * ctx.XAxis3D.BarGap / 100.0);
			float relativeGapZ = (float) (0.5 * ctx.ZAxis3D.BarGap / 100.0);

			float Width = 1.0F - 2 * relativeGapX;
			float Depth = 1.0F - 2 * relativeGapZ;
			Pt3D CornerOrigin = new Pt3D(X + relativeGapX, (float) ctx.YAxis3D.GetCalculatedMinValue(), relativeGapZ);
			Marker3DStackedStratum ret = new Marker3DStackedStratum(CornerOrigin, Width, (float) ctx.YAxis3D.GetCalculatedMaxValue(), Depth);

			// sum all values for the ZAxis position with X.
			//
			// remember, value can be < 0.0; we are computing the total sum & would not
			// like negative values altering the total sum
			float faTotal = 0.0F;
			foreach(SeriesDrawing s in ctx.SeriesDrawingList) 
			{
				if(s.IsReconciled)
				{
					bool bIsDataPointVisible = s.IsDataPointVisible(ctx.XAxis3D.GetSortedDataPoint(X));
					float yValue = bIsDataPointVisible ? (float) Math.Max(0, (double) s.GetSeries().GetValue(SeriesComponent.Y, ctx.XAxis3D.GetSortedDataPoint(X))) : 0.0F;
					if(yValue > 0.0F)						
						faTotal += yValue;
				}
			}

			foreach(SeriesDrawing s in ctx.SeriesDrawingList) 
			{
				if(s.IsReconciled)
				{
					bool bIsDataPointVisible = s.IsDataPointVisible(ctx.XAxis3D.GetSortedDataPoint(X));
					float yValue = bIsDataPointVisible ? (float) Math.Max(0, (double) s.GetSeries().GetValue(SeriesComponent.Y, ctx.XAxis3D.GetSortedDataPoint(X))) : 0.0F;
					if(yValue > 0.0F)						
					{
						// The total is positive here for the same reason as in the vertical
						// version, so each stratum is this series' share of 100.
						float normYValue = (yValue/faTotal) * 100.0F; // normalize
						Marker3DStratum stratum = new Marker3DStratum(s, ctx.XAxis3D.GetSortedDataPoint(X));
						ret.AddStratum(stratum, normYValue);
					}
				}
			}

			return ret;
		}

		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			MarkerIconBase ret = new MarkerIconBarPercentHoriz(legendObjPtr);

			return ret;
		}
	}
}
