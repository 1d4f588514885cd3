/*
 * Configures a two-dimensional line chart: it reports Line2D, uses the Line marker by default and
 * otherwise relies on the inherited category behaviour, except that it turns off gap alignment on
 * the X axes.
 */
using System;
using System.Collections;

using GsData = SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    internal class ChartTypeCommon2DLine : ChartTypeCommon2DCategory
    {
        public ChartTypeCommon2DLine()
        {

        }

        public override ChartType GetChartType()
        {
            return ChartType.Line2D;
        }

        public override MarkerType GetDefaultMarkerType()
        {
            return MarkerType.Line;
        }

        /// <summary>
        /// Base reconciliation runs first. X and XPrime are skipped when absent, and a non-AxisX
        /// entry makes the cast throw.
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
