/*
 * Configures a two-dimensional volume chart. It draws with Stick markers by default, relies on the
 * inherited category behaviour for data and drawing, turns off gap alignment on the X axes and
 * supplies its own legend icon.
 */
using System;
using System.Collections;

using GsData = SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    internal class ChartTypeCommon2DVolume : ChartTypeCommon2DCategory
    {
        public ChartTypeCommon2DVolume()
        {

        }

        public override ChartType GetChartType()
        {
            return ChartType.Volume2D;
        }

        public override MarkerType GetDefaultMarkerType()
        {
            return MarkerType.Stick;
        }

        public override void ReconcileAxisProperties(Hashtable axisMap)
        {
            base.ReconcileAxisProperties(axisMap);

            AxisX axisX = (AxisX)axisMap[(object)AxisTypes.X];
            if (null != axisX)
            {
                axisX.IsGapAligned = false;
            }

            axisX = (AxisX)axisMap[(object)AxisTypes.XPrime];
            if (null != axisX)
            {
                axisX.IsGapAligned = false;
            }
        }

        /// <summary>
        /// Ignores seriesMarkerType and always returns a MarkerIconVolume bound to the given legend
        /// object, so every legend entry of this chart type gets the same kind of icon.
        /// </summary>
        public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
        {
            MarkerIconBase markerObjIconPtr = new MarkerIconVolume(legendObjPtr);
            return markerObjIconPtr;
        }
    }
}
