using System;
using System.Collections;
using System.Runtime.Remoting.Messaging;
using System.Runtime.CompilerServices;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
    /// <summary>
    /// This is the factory class that knows object types and algorithms to draw 2D vertical bar charts.
    /// </summary>
    [CLSCompliantAttribute(true)]
    internal class ChartTypeCommon2DBarStackedPercent : ChartTypeCommon2DBarStacked
	{
		public ChartTypeCommon2DBarStackedPercent() : base()
		{
            // empty
		}
		/// <summary>
		/// Type of the chart for which this factory object is used.
		/// </summary>
		/// <returns>The chart type in enum ChartType.</returns>
		public override ChartType GetChartType() 
		{
			return ChartType.BarStackedPercent2D;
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
			// Only the Y axis is fixed to a 0 to 100 scale; other axes use the stacked scaling.
			if(AxisTypes.Y != axis.GetAxisType())
			{
				base.GetAxisData(axis, seriesDrawingList, 
					startDataPoint, endDataPoint, out minValue, out maxValue, out points);
				return;
			}

			minValue = 0.0;
			maxValue = 100.0;
			points = 0;

			try
			{
				// Find out the biggest points amount in bar series markers.
				foreach(SeriesDrawing seriesDrawing in seriesDrawingList)
				{
					if((MarkerType.Bar == seriesDrawing.MarkerType) ||
						(MarkerType.CurChartType == seriesDrawing.MarkerType))
					{
						seriesDrawing.MapToXPrime = false;
						seriesDrawing.MapToYPrime = false;

						if(points < seriesDrawing.MaxDataPoints)
						{
							points = seriesDrawing.MaxDataPoints;
						}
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
			// All markers are created first because each data point is pushed to every marker
			// inside the point loop below.
			try
			{
				//
				// Calculate percents for each bar of each bar marker.
				//
				ArrayList markers = new ArrayList(barList.Count);
				int nBar;
				SeriesMarker2DBarStackedPercent barMarker;
				for(nBar = 0; nBar < barList.Count; ++nBar)
				{
					barMarker = AllocatePercentBarSeriesMarker(grid, (SeriesDrawing)barList[nBar], 
						axisMap, nBar+1, barList.Count);
					markers.Add(barMarker);
				}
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

				// Calculate percentages for each data point in the range.
				double[] dValues = new double[barList.Count];
				double[] dPercentVals = new double[barList.Count];	// store percentage value for each data point

				int nPoint, nBar2;
				double dValueSum;
				double dDesiredPoint;
				// Points are read in the X axis sort order; hidden points and negative values
				// count as 0.
				AxisX axisx = (AxisX)axisMap[AxisTypes.X];
				for(nPoint = 0; nPoint < nBarPoints; ++nPoint)
				{
					nBar2 = 0;
					foreach(SeriesDrawing seriesDrawing in barList)
					{
						dValues[nBar2] = 0.0;
						if(seriesDrawing.IsDataPointVisible(axisx.GetSortedDataPoint(
							nPoint+nStart)))
						{
							Series data = seriesDrawing.GetSeries();
							dValues[nBar2] = data.GetValue(SeriesComponent.Y, 
								axisx.GetSortedDataPoint(nPoint+nStart));
							if(dValues[nBar2] < 0)
							{
								dValues[nBar2] = 0;
							}
						}
						++nBar2;
					}

					dValueSum = 0;
					nBar2 = 0;
					for(; nBar2 < barList.Count; ++nBar2)
					{
						dValueSum += dValues[nBar2];
					}
			
					nBar2 = 0;
					for(; nBar2 < barList.Count; ++nBar2)
					{
						// When all values at a point are 0, the sum is 0 and the percentages are
						// set to 0.
						dPercentVals[nBar2] = (dValueSum > 0.0) ? (dValues[nBar2] / dValueSum) * 100.0 : 0.0;
					}
					nBar2 = 0;
					// Each bar starts where the previous one ended; for example, 20, 30 and 50
					// start at 0, 20 and 50.
					dDesiredPoint = 0.0;
					foreach(SeriesMarker2DBarStackedPercent percentMarker in markers)
					{
						percentMarker.GeneratePercentBarMarker(
							nPoint+nStart, dPercentVals[nBar2], dDesiredPoint);
						dDesiredPoint += dPercentVals[nBar2];
						++nBar2;
					}
				}

				// Markers are added only after every point is generated; if an exception is
				// caught, none are added, yet the method still returns true.
				foreach(SeriesMarker2DBarStackedPercent percentMarker in markers)
				{
					visualGridObjList.Add(percentMarker);
				}
			}
			catch(Exception e)
			{
				System.Diagnostics.Debug.WriteLine("Got exception: " + e.Message + "\n" + e.StackTrace);
			}
			return true;
		}
		/// <summary>
		/// Allocate series marker for bar series.
		/// </summary>
		/// <param name="grid">The grid object used for marker drawing.</param>
		/// <param name="seriesDrawing">The series drawing object that contains the series to be drawn.</param>
		/// <param name="axisMap">The container for axis objects.</param> 
		/// <param name="nthSeries">The sequence number of this bar series in the bar series list.</param>
		/// <param name="totalSeries">The total number of bar series.</param>
		/// <returns>The series bar marker.</returns>
		protected virtual SeriesMarker2DBarStackedPercent AllocatePercentBarSeriesMarker(Grid grid,
			SeriesDrawing seriesDrawing, Hashtable axisMap, int nthSeries, int totalSeries)
		{
			return new SeriesMarker2DBarStackedPercent(grid, seriesDrawing, axisMap, nthSeries, totalSeries);
		}
		/// <summary>
		/// Create the appropriate legend drawing object for the chart.
        /// </summary>
        /// <param name="legendObjPtr">The legend object that will be showing the marker.</param>
        /// <param name="seriesMarkerType">The series marker type.</param>
        /// <returns>The drawing object for the series marker in the legend.</returns>
		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			// The same percent icon is returned for every marker type.
			MarkerIconBase icon = new MarkerIconBarPercent(legendObjPtr);
			return icon;
		}
	}
}
