/*
 * Configures a two-dimensional scatter chart: it reports Scatter2D, uses the Scatter marker by
 * default and otherwise relies on the inherited category behaviour, apart from turning off gap
 * alignment on the X axes.
 */
using System;
using System.Collections;

using GsData = SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    internal class ChartTypeCommon2DScatter : ChartTypeCommon2DCategory
    {
        public ChartTypeCommon2DScatter()
        {

        }

        public override ChartType GetChartType()
        {
            return ChartType.Scatter2D;
        }

        public override MarkerType GetDefaultMarkerType()
        {
            return MarkerType.Scatter;
        }

        /// <summary>
        /// The base runs first. X and XPrime are skipped when absent, and a non-AxisX entry makes
        /// the cast throw.
        /// </summary>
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
    }
}
