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
    internal class ChartTypeCommon2DAreaStackedFloating : ChartTypeCommon2DAreaStacked
	{
		public ChartTypeCommon2DAreaStackedFloating() : base()
		{
		}
		/// <summary>
		/// Type of the chart for which this factory object is used.
		/// </summary>
		/// <returns>The chart type in enum ChartType.</returns>
		public override ChartType GetChartType() 
		{
			return ChartType.AreaStackedFloating2D;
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
		protected override SeriesMarker2DAreaStacked AllocateStackedAreaSeriesMarker(Grid grid,
			SeriesDrawing seriesDrawing, Hashtable axisMap, int nthSeries, int totalSeries)
		{
			return new SeriesMarker2DAreaStackedFloating(grid, seriesDrawing, axisMap, nthSeries, totalSeries);
		}
		/// <summary>
		/// Return if it is a floating base area stacked chart.
		/// </summary>
		/// <returns>True if it is a floating base area stacked chart, false otherwise.</returns>
		protected override bool IsFloating()
		{
			// This makes the inherited HandleAreaSeriesList use the first series only as the base.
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
			// The same floating-area icon is returned for every marker type.
			MarkerIconBase icon = new MarkerIconAreaFloating(legendObjPtr);
			return icon;
		}
	}
}
