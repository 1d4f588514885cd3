using System;
using System.Collections;
using System.Runtime.Remoting.Messaging;
using System.Runtime.CompilerServices;

namespace SolvoTro.IxsaVex.Charting
{
    /// <summary>
    /// This is the factory class that knows object types and algorithms to draw 2D vertical bar charts.
    /// </summary>
    [CLSCompliantAttribute(true)]
    internal class ChartTypeCommon2DBarStackedFloating : ChartTypeCommon2DBarStacked
	{
		public ChartTypeCommon2DBarStackedFloating() : base()
		{
            // empty
		}
		/// <summary>
		/// Type of the chart for which this factory object is used.
		/// </summary>
		/// <returns>The chart type in enum ChartType.</returns>
		public override ChartType GetChartType() 
		{
			return ChartType.BarStackedFloating2D;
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
		protected override SeriesMarker2DBarStacked AllocateStackedBarSeriesMarker(Grid grid,
			SeriesDrawing seriesDrawing, Hashtable axisMap, int nthSeries, int totalSeries)
		{
			// Every series, including the first, is still added for drawing; the floating marker
			// decides how the base is shown.
			return new SeriesMarker2DBarStackedFloating(grid, seriesDrawing, axisMap, nthSeries, totalSeries);
		}
		/// <summary>
		/// Create the appropriate legend drawing object for the chart.
        /// </summary>
		/// <param name="legendObjPtr">The legend object that will be showing the marker.</param>
        /// <param name="seriesMarkerType">The series marker type.</param>
        /// <returns>The drawing object for the series marker in the legend.</returns>
		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			// The same floating icon is returned for every marker type.
			MarkerIconBase icon = new MarkerIconBarFloating(legendObjPtr);
			return icon;
		}
	}
}
