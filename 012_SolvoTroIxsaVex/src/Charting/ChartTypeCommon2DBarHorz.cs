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
    internal class ChartTypeCommon2DBarHorz : ChartTypeCommon2DBar
	{
		public ChartTypeCommon2DBarHorz() : base()
		{
			// Set before any other setup so the shared category code treats this chart as
			// horizontal.
			isHorizontalTypeChart = true;
		}
		/// <summary>
		/// Determines the type of the chart.
		/// </summary>
		/// <returns>The chart type.</returns>
		public override ChartType GetChartType() 
		{
			return ChartType.Bar2DHorizontal;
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
			// Only bars and series that follow the chart type may share a horizontal bar chart.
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
				// The axes are swapped: categories run vertically and values run horizontally.
				axisx.SetAxisHorizontal(false);
				axisx.AxisPosition = AxisPositionType.Variable;
				// Reversing the category axis puts the first category at the top; this is applied
				// only to the primary axis.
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
		/// Create the appropriate legend drawing object for the chart.
        /// </summary>
        /// <param name="legendObjPtr">The legend object that will be showing the marker.</param>
        /// <param name="seriesMarkerType">The series marker type.</param>
        /// <returns>The drawing object for the series marker in the legend.</returns>
		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			// The same horizontal-bar icon is returned for every marker type.
			MarkerIconBase icon = new MarkerIconBarHoriz(legendObjPtr);
			return icon;
		}
	}
}
