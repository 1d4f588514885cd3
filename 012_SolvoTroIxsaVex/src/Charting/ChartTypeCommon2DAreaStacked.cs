using System;
using System.Collections;
using System.ComponentModel;
using System.Runtime.Remoting.Messaging;
using System.Runtime.CompilerServices;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
    /// <summary>
    /// This is the factory class that knows object types and algorithms to draw 2D area charts.
    /// </summary>
    [CLSCompliantAttribute(true)]
    internal class ChartTypeCommon2DAreaStacked : ChartTypeCommon2DCategory
	{
		public ChartTypeCommon2DAreaStacked() : base()
		{
            // empty
		}
		/// <summary>
		/// Type of the chart for which this factory object is used.
		/// </summary>
		/// <returns>The chart type in enum ChartType.</returns>
		public override ChartType GetChartType() 
		{
			return ChartType.AreaStacked2D;
		}
		/// <summary>
		/// The default marker type for all series to which marker types are unknown yet.
		/// </summary>
		/// <returns>The default marker type.</returns>
		public override MarkerType GetDefaultMarkerType() 
		{
			return MarkerType.Area;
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
				// Areas are drawn point to point, not centred in category gaps as bars are.
				axisx.IsGapAligned = false;
			}
			axisx = (AxisX) axisMap[AxisTypes.XPrime];
			if(axisx != null) 
			{
				axisx.IsGapAligned = false;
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

			// The Y axis is scaled from the stacked totals: the maximum is the largest per-point
			// sum across area series, and the minimum stays 0.
			try
			{
                // Find out the biggest points amount in area and floating area series markers.
                foreach (SeriesDrawing seriesDrawing in seriesDrawingList)
                {
                    // Only area series and series that follow the chart type are stacked, and they
                    // are pinned to the primary axes so they share one stack.
                    if ((MarkerType.Area == seriesDrawing.MarkerType) ||
                        (MarkerType.CurChartType == seriesDrawing.MarkerType))
                    {
                        seriesDrawing.MapToXPrime = false;
                        seriesDrawing.MapToYPrime = false;

                        // The range is sized by the longest series, so shorter series contribute
                        // nothing beyond their own points.
                        if (points < seriesDrawing.MaxDataPoints)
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
                // Negative values are clamped to 0 so they cannot shrink the stack; for example,
                // 5, -3 and 2 at one point total 7.
                foreach (SeriesDrawing seriesDrawing in seriesDrawingList)
                {
                    if ((MarkerType.Area == seriesDrawing.MarkerType) ||
                        (MarkerType.CurChartType == seriesDrawing.MarkerType))
                    {
                        Series series = seriesDrawing.GetSeries();
                        for (int i = 0; i < nPoints; ++i)
                        {
                            // Hidden points add nothing to the total, so hiding a point can lower
                            // the axis maximum.
                            if (seriesDrawing.IsDataPointVisible(nStartPoints + i))
                            {
                                dSum[i] += Math.Max(0, series.GetValue(axis.GetSeriesComponentType(), nStartPoints + i));
                            }
                        }
                    }
                }

				// If every total is 0 or negative, or an exception is caught above, maxValue stays
				// 0.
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
		/// Handle marker drawing for area series.
		/// </summary>
		/// <param name="grid">The grid object used for marker drawing.</param>
		///<param name="areaList">The area series list.</param>
		/// <param name="axisMap">The container for axis objects.</param> 
		/// <param name="visualGridObjList">The container for marker drawing arrays.</param> 
		/// <param name="startDataPoint">The starting data point of the range.</param>
		/// <param name="endDataPoint">The ending data point of the range.</param>
		/// <returns>True if the marker drawing arrays are allocated, otherwise false.</returns>
		protected override bool HandleAreaSeriesList(Grid grid, ArrayList areaList,
			Hashtable axisMap, ArrayList visualGridObjList, int startDataPoint, int endDataPoint)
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

			// Each marker adds its values onto fBase as it is generated, so series must be
			// processed in list order for each to sit on the one before.
			float[] fBase = new float[nAreaPoints];
			for(int i = 0; i < nAreaPoints; ++i)
			{
				fBase[i] = 0f;			// The initial value for base is all to 0 for stacked area series
			}

			// The index is 1-based because the first series is treated specially when the chart is
			// floating.
			int nStackedArea = 1;
			foreach(SeriesDrawing seriesDrawing in areaList)
			{
				SeriesMarker2DAreaStacked areaMarker = AllocateStackedAreaSeriesMarker(
					grid, seriesDrawing, axisMap, nStackedArea, areaList.Count);
				areaMarker.GenerateStackedDrawingObjects(fBase, startDataPoint, endDataPoint);

				// In a floating chart the first series still raises fBase, making it the invisible
				// floor for the others, but it is never added for drawing.
				if(!(1==nStackedArea && IsFloating()))						// We don't need to draw the first area series for floating area series.
				{
					visualGridObjList.Add(areaMarker);
				}
				++nStackedArea;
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
                if ((MarkerType.Area == seriesDrawing.MarkerType) ||
                    (MarkerType.CurChartType == seriesDrawing.MarkerType))
                {
					// Labels are turned off and both prime axes are cleared for stacked series;
					// the base reconciliation runs afterwards and sees these values.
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
		/// Handle marker drawing for area series.
		/// </summary>
		/// <param name="grid">The grid object used for marker drawing.</param>
		/// <param name="seriesDrawing">The series drawing object that contains the series to be drawn.</param>
		/// <param name="axisMap">The container for axis objects.</param>
		/// <param name="nthSeries">The sequence number of this area series in the area series list.</param>
		/// <param name="totalSeries">The total number of area series.</param>
		/// <returns>The series area marker.</returns>
		protected virtual SeriesMarker2DAreaStacked AllocateStackedAreaSeriesMarker(Grid grid,
			SeriesDrawing seriesDrawing, Hashtable axisMap, int nthSeries, int totalSeries)
		{
			return new SeriesMarker2DAreaStacked(grid, seriesDrawing, axisMap, nthSeries, totalSeries);
		}
		/// <summary>
		/// Return if it is a floating base area stacked chart.
		/// </summary>
		/// <returns>True if it is a floating base area stacked chart, false otherwise.</returns>
		protected virtual bool IsFloating()
		{
			return false;
		}
		/// <summary>
		/// Create the appropriate legend drawing object for the chart.
        /// </summary>
        /// <param name="legendObjPtr">The legend object that will be showing the marker.</param>
        /// <param name="seriesMarkerType">The series marker type.</param>
        /// <returns>The drawing object for the series marker in the legend.</returns>
		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			// The same legend icon is returned whatever marker type is passed in.
			MarkerIconBase icon = new MarkerIconAreaStacked(legendObjPtr);
			return icon;
		}
	}
}
