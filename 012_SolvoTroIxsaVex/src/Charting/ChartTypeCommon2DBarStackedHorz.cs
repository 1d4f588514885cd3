using System;
using System.Collections;
using System.Runtime.Remoting.Messaging;
using System.Runtime.CompilerServices;

namespace SolvoTro.IxsaVex.Charting
{
    /// <summary>
    /// This is the factory class that knows object types and algorithms to draw 2D stacked horizontal bar charts.
    /// </summary>
    [CLSCompliantAttribute(true)]
    internal class ChartTypeCommon2DBarStackedHorz : ChartTypeCommon2DBarStacked
	{
		public ChartTypeCommon2DBarStackedHorz() : base()
		{
            // empty
		}
		/// <summary>
		/// Type of the chart for which this factory object is used.
		/// </summary>
		/// <returns>The chart type in enum ChartType.</returns>
		public override ChartType GetChartType() 
		{
			return ChartType.BarStacked2DHorizontal;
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
		/// Determine whether the two marker type can coexist in the chart or not.
		/// </summary>
		/// <param name="markerType">The marker type in containing the series.</param>
		/// <returns>True if the marker types can coexist, false otherwise.</returns>
		public override bool CanMarkerCoexist(MarkerType markerType)
		{
			// Only bars and series that follow the chart type may share this chart.
			bool bCanCoexist = false;
			switch(markerType)
			{
				case MarkerType.CurChartType:
				case MarkerType.Bar:
					bCanCoexist = true;
					break;
				default:
					break;
			}
			return bCanCoexist;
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
				// Axes are swapped for the horizontal layout, and the primary category axis is
				// reversed so the first category is at the top.
				axisx.SetAxisHorizontal(false);
				axisx.AxisPosition = AxisPositionType.Variable;
				axisx.ReverseValueDirection = true;
			}
			axisx = (AxisX) axisMap[AxisTypes.XPrime];
			if(axisx != null)
			{
				axisx.SetAxisHorizontal(false);
				axisx.AxisPosition = AxisPositionType.Variable;
			}

			AxisY axisy = (AxisY) axisMap[AxisTypes.Y];
			if(axisy != null)
			{
				axisy.SetAxisHorizontal(true);
				axisy.AxisPosition = AxisPositionType.Variable;
			}
			axisy = (AxisY) axisMap[AxisTypes.YPrime];
			if(axisy != null)
			{
				axisy.SetAxisHorizontal(true);
				axisy.AxisPosition = AxisPositionType.Variable;
			}
		}
		/// <summary>
		/// Allocate stacked bar series marker for the horizontal chart type.
		/// </summary>
		/// <param name="grid">The grid object used for marker drawing.</param>
		/// <param name="seriesDrawing">The series drawing object that contains the series to be drawn.</param>
		/// <param name="axisMap">The container for axis objects.</param>
		/// <param name="nthSeries">The sequence number of this bar series in the bar series list.</param>
		/// <param name="totalSeries">The total number of bar series.</param>
		/// <returns>The series bar marker.</returns>
		protected override SeriesMarker2DBarStacked AllocateStackedBarSeriesMarker(Grid grid,
			SeriesDrawing seriesDrawing, Hashtable axisMap, int nthSeries, int totalSeries)
		{
			return new SeriesMarker2DBarStackedHorz(grid, seriesDrawing, axisMap, nthSeries, totalSeries);
		}
		/// <summary>
		/// Create the appropriate legend drawing object for the chart.
        /// </summary>
        /// <param name="legendObjPtr">The legend object that will be showing the marker.</param>
        /// <param name="seriesMarkerType">The series marker type.</param>
        /// <returns>The drawing object for the series marker in the legend.</returns>
		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			// The horizontal stacked icon is returned regardless of marker type, unlike the
			// vertical version.
			MarkerIconBase icon = new MarkerIconBarStackedHoriz(legendObjPtr);
			return icon;
		}
	}
}
