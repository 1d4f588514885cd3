using System;
using System.Collections;
using System.ComponentModel;
using System.Runtime.Remoting.Messaging;
using System.Runtime.CompilerServices;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
    /// <summary>
    /// This is the factory class that knows object types and algorithms to draw 2D stacked, floating base vertical bar charts.
    /// </summary>
    [CLSCompliantAttribute(true)]
    internal class ChartTypeCommon2DBarStacked : ChartTypeCommon2DCategory
	{
		public ChartTypeCommon2DBarStacked() : base()
		{
            // empty
		}
		/// <summary>
		/// Determines the type of the chart.
		/// </summary>
		/// <returns>The chart type.</returns>
		public override ChartType GetChartType() 
		{
			return ChartType.BarStacked2D;
		}
		/// <summary>
		/// The default marker type for all series to which marker types are unknown yet.
		/// </summary>
		/// <returns>The default marker type.</returns>
		public override MarkerType GetDefaultMarkerType() 
		{
			return MarkerType.Bar;
		}
		/// <summary>
		/// Perform any minimum/maximum adjustment of the axis.
		/// </summary>
		/// <param name="axisMap">A hashtable of axes, keyed on the axis type.</param>
		public override void ReconcileAxisProperties(Hashtable axisMap) 
		{
			base.ReconcileAxisProperties(axisMap);

			AxisX axisx = (AxisX) axisMap[AxisTypes.X];
			if(axisx != null) 
			{
				axisx.IsGapAligned = true;
				axisx.BarOverlap = 0;
			}
			axisx = (AxisX) axisMap[AxisTypes.XPrime];
			if(axisx != null) 
			{
				axisx.IsGapAligned = true;
				axisx.BarOverlap = 0;
			}
		}
		/// <summary>
		/// Determine the exact min and max for the axis, for the given data interval; the base class handles the axes mode,
		/// and figures out the user-entered values if any. For linear axis mode, this function determines the automatic scaling
		/// values.
		/// </summary>
		/// <param name="axis">The axis to be determined of scaling values.</param>
		/// <param name="seriesDrawingList">The container for axis-series drawing objects.</param>
		/// <param name="startDataPoint">The starting data point of the range.</param>
		/// <param name="endDataPoint">The ending data point of the range.</param>
		/// <param name="minValue">Axis minimum value to return.</param>
		/// <param name="maxValue">Axis maximum value to return.</param>
		/// <param name="points">Axis number of scaling units to be calculated.</param>
		/// 
		public override void GetAxisData(AxisBase axis, 
			SeriesDrawingCollection seriesDrawingList, int startDataPoint, int endDataPoint, 
			out double minValue, out double maxValue, out int points)
		{
			minValue = 0.0;
			maxValue = 0.0;
			points = 0;

			if(AxisTypes.X == axis.GetAxisType())
			{
				// Set the axis mode to category always.
				axis.AxisMode = AxisMode.Category;
				base.GetAxisData(axis, seriesDrawingList, 
					startDataPoint, endDataPoint, out minValue, out maxValue, out points);
				return;
			}
			else if(AxisTypes.YPrime == axis.GetAxisType() ||
					AxisTypes.XPrime == axis.GetAxisType())
			{
				base.GetAxisData(axis, seriesDrawingList, 
					startDataPoint, endDataPoint, out minValue, out maxValue, out points);
				return;
			}

			// The value axis is scaled from the largest per-point sum of bar series, with negative
			// values clamped to 0; for example, 4, 6 and -2 total 10.
			try
			{
				// Find out the biggest points amount in other series.
				foreach(SeriesDrawing seriesDrawing in seriesDrawingList)
				{
					if((MarkerType.Bar == seriesDrawing.MarkerType) ||
						(MarkerType.CurChartType == seriesDrawing.MarkerType))
					{
						// Stacked bars are kept on the primary axes so that every series shares
						// one stack.
						seriesDrawing.MapToXPrime = false;
						seriesDrawing.MapToYPrime = false;

						if(points < seriesDrawing.MaxDataPoints)
						{
							points = seriesDrawing.MaxDataPoints;
						}
					}
				}

				int nStartPoints, nEndPoints, nPoints;
				CalcDataPointRange(startDataPoint, endDataPoint, points, 
					out nStartPoints, out nEndPoints, out nPoints);

				double[] dSum = new double[nPoints];

				for(int i = 0; i < nPoints; ++i)
				{
					dSum[i] = 0.0;
				}
                foreach (SeriesDrawing seriesDrawing in seriesDrawingList)
                {
                    if ((MarkerType.Bar == seriesDrawing.MarkerType) ||
                        (MarkerType.CurChartType == seriesDrawing.MarkerType))
                    {
                        Series series = seriesDrawing.GetSeries();
                        for (int i = 0; i < nPoints; ++i)
                        {
                            // Hidden points add nothing to the total, so the axis maximum can drop
                            // when points are hidden.
                            if (seriesDrawing.IsDataPointVisible(nStartPoints + i))
                            {
                                dSum[i] += Math.Max(0, series.GetValue(axis.GetSeriesComponentType(), nStartPoints + i));
                            }
                        }
                    }
                }

				// If no total is positive, or an exception is caught above, maxValue stays 0.
				for(int i = 0; i < nPoints; ++i)
				{
					if(maxValue < dSum[i])
					{
						maxValue = dSum[i];
					}
				}
			}
			catch(Exception e)
			{
				System.Diagnostics.Debug.WriteLine("Got exception: " + e.Message + "\n" + e.StackTrace);
			}
		}
		/// <summary>
		/// Handle marker drawing for bar series.
		/// </summary>
		/// <param name="grid">The grid object used for marker drawing.</param>
		/// <param name="barList">The marker list of bar series.</param>
		/// <param name="axisMap">The container for axis objects.</param>
		/// <param name="visualGridObjList">The container for marker drawing arrays.</param> 
		/// <param name="startDataPoint">The starting data point of the range.</param>
		/// <param name="endDataPoint">The ending data point of the range.</param>
		/// <returns>True if the marker drawing arrays are allocated, otherwise false.</returns>
		protected override bool HandleBarSeriesList(Grid grid, ArrayList barList,
			Hashtable axisMap, ArrayList visualGridObjList, int startDataPoint, int endDataPoint)
		{
			// Find out the biggest points amount in bar series markers.
			int nPtsSeries = 0;
			foreach(SeriesDrawing bar in barList)
			{
				if(nPtsSeries < bar.MaxDataPoints)
				{
					nPtsSeries = bar.MaxDataPoints;
				}
			}
			int nStart, nEnd, nBarPoints;
			CalcDataPointRange(startDataPoint, endDataPoint, nPtsSeries, 
				out nStart, out nEnd, out nBarPoints);

			// Each marker adds its heights onto fBase, so list order decides the stacking order
			// from the bottom up.
			float[] fBase = new float[nBarPoints];
			for(int i = 0; i < nBarPoints; ++i)
			{
				fBase[i] = 0f;			// The initial value for base is all to 0 for stacked bar series
			}
			// The index is 1-based; every bar series is drawn, including the first in floating
			// subclasses, whose markers handle the base themselves.
			int nNthBar = 1;
			foreach(SeriesDrawing seriesDrawing in barList)
			{
				SeriesMarker2DBarStacked barMarker = AllocateStackedBarSeriesMarker(
					grid, seriesDrawing, axisMap, nNthBar, barList.Count);
				barMarker.GenerateStackedDrawingObjects(fBase, startDataPoint, endDataPoint);

				visualGridObjList.Add(barMarker);
				++nNthBar;
			}
			return true;
		}
		/// <summary>
		/// Perform any series type specific reconciliation of drawing properties that are not under the application's control.
		/// </summary>
		/// <param name="seriesDrawing">The series drawing object that contains the series to be drawn.</param>
		public override void ReconcileSeriesDrawingProperties(SeriesDrawing seriesDrawing) 
		{
			try
			{
                if ((MarkerType.Bar == seriesDrawing.MarkerType) ||
                    (MarkerType.CurChartType == seriesDrawing.MarkerType))
                {
					// Labels are disabled and prime axes cleared before the base reconciliation
					// runs.
					seriesDrawing.MarkerLabelsOn = false;
					seriesDrawing.MapToXPrime = false;
					seriesDrawing.MapToYPrime = false;
				}

				base.ReconcileSeriesDrawingProperties(seriesDrawing);
			}
			catch(Exception e)
			{
				System.Diagnostics.Debug.WriteLine("Got exception: " + e.Message + "\n" + e.StackTrace);
			}
		}
		/// <summary>
		/// Allocate stacked bar series marker object.
		/// </summary>
		/// <param name="grid">The grid object used for marker drawing.</param>
		/// <param name="seriesDrawing">The series drawing object that contains the series to be drawn.</param>
		/// <param name="axisMap">The container for axis objects.</param>
		/// <param name="nthSeries">The sequence number of this bar series in the bar series list.</param>
		/// <param name="totalSeries">The total number of bar series.</param>
		/// <returns>The series bar marker.</returns>
		protected virtual SeriesMarker2DBarStacked AllocateStackedBarSeriesMarker(Grid grid,
			SeriesDrawing seriesDrawing, Hashtable axisMap, int nthSeries, int totalSeries)
		{
			return new SeriesMarker2DBarStacked(grid, seriesDrawing, axisMap, nthSeries, totalSeries);
		}
		/// <summary>
		/// Create the appropriate legend drawing object for the chart.
        /// </summary>
        /// <param name="legendObjPtr">The legend object that will be showing the marker.</param>
        /// <param name="seriesMarkerType">The series marker type.</param>
        /// <returns>The drawing object for the series marker in the legend.</returns>
		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			// Only bar series get the stacked icon; other marker types fall back to the base
			// class.
			switch(seriesMarkerType)
			{
				case MarkerType.Bar:
				{
					return new MarkerIconBarStacked(legendObjPtr);
				}
				default:
				{
					return base.CreateMarkerIcon(legendObjPtr, seriesMarkerType);
				}
			}
		}
	}
}
