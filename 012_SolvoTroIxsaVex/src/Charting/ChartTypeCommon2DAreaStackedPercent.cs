using System;
using System.Collections;
using System.Runtime.Remoting.Messaging;
using System.Runtime.CompilerServices;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
    /// <summary>
    /// This is the factory class that knows object types and algorithms to draw 2D area charts.
    /// </summary>
    [CLSCompliantAttribute(true)]
    internal class ChartTypeCommon2DAreaStackedPercent : ChartTypeCommon2DAreaStacked
	{
		public ChartTypeCommon2DAreaStackedPercent() : base()
		{
            // Empty
		}
		/// <summary>
		/// Type of the chart for which this factory object is used.
		/// </summary>
		/// <returns>The chart type in enum ChartType.</returns>
		public override ChartType GetChartType() 
		{
			return ChartType.AreaStackedPercent2D;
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
			// Only the Y axis is fixed to 0 to 100; every other axis uses the stacked scaling.
			if(AxisTypes.Y != axis.GetAxisType())
			{
				base.GetAxisData(axis, seriesDrawingList, 
					startDataPoint, endDataPoint, out minValue, out maxValue, out points);
				return;
			}

			// The percent scale is fixed, so only the point count is computed below.
			minValue = 0.0;
			maxValue = 100.0;
			points = 0;

			try
			{
				// Find out the biggest points amount in area series markers.
				foreach(SeriesDrawing seriesDrawing in seriesDrawingList)
				{
					if((MarkerType.Area == seriesDrawing.MarkerType) ||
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
		/// Handle marker drawing for area series.
		/// </summary>
		/// <param name="grid">The grid object used for marker drawing.</param>
		/// <param name="areaList">The marker list of area series.</param>
		/// <param name="axisMap">The container for axis objects.</param> 
		/// <param name="visualGridObjList">The container for marker drawing arrays.</param> 
		/// <param name="startDataPoint">The starting data point of the range.</param>
		/// <param name="endDataPoint">The ending data point of the range.</param>
		/// <returns>True if the marker drawing arrays are allocated, otherwise false.</returns>
		protected override bool HandleAreaSeriesList(Grid grid, ArrayList areaList,
			Hashtable axisMap, ArrayList visualGridObjList, int startDataPoint, int endDataPoint)
		{
			try
			{
				// Find out the biggest points amount in area series markers.
				int nPtsSeries = 0;
				foreach(SeriesDrawing area in areaList)
				{
					if(nPtsSeries < area.MaxDataPoints)
					{
						nPtsSeries = area.MaxDataPoints;
					}
				}
				int nStart, nEnd, nAreaPoints;
				CalcDataPointRange(startDataPoint, endDataPoint, nPtsSeries, 
					out nStart, out nEnd, out nAreaPoints);

				double[] dValues = new double[areaList.Count];
				ArrayList percValue = new ArrayList(areaList.Count);
				// Allocate arrays for percentage data.
				for(int i = 0; i < areaList.Count; ++i)
				{
					double[] dPercent = new double[nAreaPoints];
					for(int k = 0; k < nAreaPoints; ++k)
					{
						dPercent[k] = 0.0;
					}
					percValue.Add(dPercent);
				}

				// Values are read through the X axis sort order, so the percentages follow the
				// order the axis displays.
				AxisX axisx = (AxisX)axisMap[AxisTypes.X];
				// Calculate percentages for each data point in the range.
				for(int i = 0; i < nAreaPoints; ++i)
				{
					int nArea = 0;
					foreach(SeriesDrawing seriesDrawing in areaList)
					{
						double dMarkerVal = 0.0;
						// Hidden points and negative values count as 0 in both the value and the
						// point's total.
						if(seriesDrawing.IsDataPointVisible(axisx.GetSortedDataPoint(i+nStart)))
						{
							Series data = seriesDrawing.GetSeries();
							dMarkerVal = data.GetValue(SeriesComponent.Y, axisx.GetSortedDataPoint(i+nStart));
							if(dMarkerVal < 0)
							{
								dMarkerVal = 0;
							}
						}
						dValues[nArea] = dMarkerVal;

						++nArea;
					}
					// For example, values 2, 3 and 5 give a sum of 10 and percentages 20, 30 and
					// 50.
					double dSum = 0.0;
					nArea = 0;
					for(; nArea < areaList.Count; ++nArea)
					{
						dSum += dValues[nArea];
					}
					nArea = 0;
					for(; nArea < areaList.Count; ++nArea)
					{
						double[] percentVal = (double[])percValue[nArea];
						// When every value at a point is 0, the sum is 0 and the percentage is set
						// to 0.
						percentVal[i] = (dSum > 0.0) ? (dValues[nArea] / dSum) * 100.0 : 0.0;
					}
				}

				// Each percent marker stacks onto fBase in list order, just as the plain stacked
				// areas do.
				float[] fBase = new float[nAreaPoints];
				for(int i = 0; i < nAreaPoints; ++i)
				{
					fBase[i] = 0f;			// The initial value for base is all to 0 for stacked area series
				}

				for(int i = 0; i < areaList.Count; ++i)
				{
					// The index is 1-based to match AllocateStackedAreaSeriesMarker.
					SeriesMarker2DAreaStackedPercent areaMarker = new 
						SeriesMarker2DAreaStackedPercent(grid, (SeriesDrawing)areaList[i], 
						axisMap, i+1, areaList.Count);
					double[] percentVal = (double[])percValue[i];
					areaMarker.GeneratePercentAreaMarker(percentVal, fBase, startDataPoint, endDataPoint);
					visualGridObjList.Add(areaMarker);
				}
			}
			catch(Exception e)
			{
				System.Diagnostics.Debug.WriteLine("Got exception: " + e.Message + "\n" + e.StackTrace);
			}
			return true;
		}
		/// <summary>
		/// Create the appropriate legend drawing object for the chart.
        /// </summary>
        /// <param name="legendObjPtr">The legend object that will be showing the marker.</param>
        /// <param name="seriesMarkerType">The series marker type.</param>
        /// <returns>The drawing object for the series marker in the legend.</returns>
		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			MarkerIconBase icon = new MarkerIconAreaPercent(legendObjPtr);
			return icon;
		}
	}
}
