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
    internal class ChartTypeCommon2DBar : ChartTypeCommon2DCategory
	{
		public ChartTypeCommon2DBar() : base()
		{
            // empty
		}
		/// <summary>
		/// Type of the chart for which this factory object is used.
		/// </summary>
		/// <returns>The chart type in enum ChartType.</returns>
		public override ChartType GetChartType() 
		{
			return ChartType.Bar2D;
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
				// Bars are centred in category gaps, and overlap 0 keeps bars from the same
				// category side by side.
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
	}
}
