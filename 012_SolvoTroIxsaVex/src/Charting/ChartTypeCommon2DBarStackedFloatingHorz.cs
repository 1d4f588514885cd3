using System;
using System.Collections;
using System.Runtime.Remoting.Messaging;
using System.Runtime.CompilerServices;

namespace SolvoTro.IxsaVex.Charting
{
    /// <summary>
    /// This is the factory class that knows object types and algorithms to draw 2D horizontal bar charts.
    /// </summary>
    [CLSCompliantAttribute(true)]
    internal class ChartTypeCommon2DBarStackedFloatingHorz : ChartTypeCommon2DBarStackedHorz
	{
		public ChartTypeCommon2DBarStackedFloatingHorz() : base()
		{
            // empty
		}
		/// <summary>
		/// Type of the chart for which this factory object is used.
		/// </summary>
		/// <returns>The chart type in enum ChartType.</returns>
		public override ChartType GetChartType() 
		{
			return ChartType.BarStackedFloating2DHorizontal;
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
			// The floating horizontal marker is used with the inherited stacking loop.
			return new SeriesMarker2DBarStackedFloatingHorz(grid, seriesDrawing, axisMap, nthSeries, totalSeries);
		}
		/// <summary>
		/// Create the appropriate legend drawing object for the chart.
        /// </summary>
        /// <param name="legendObjPtr">The legend object that will be showing the marker.</param>
        /// <param name="seriesMarkerType">The series marker type.</param>
		/// <returns>The drawing object for the series marker in the legend.</returns>
		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			// The same icon is returned for every marker type.
			MarkerIconBase icon = new MarkerIconBarFloatingHoriz(legendObjPtr);
			return icon;
		}
	}
}
