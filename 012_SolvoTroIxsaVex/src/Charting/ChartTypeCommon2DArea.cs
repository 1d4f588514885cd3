/*
 * Configures the 2D area chart type on top of the shared category logic. It reports Area2D with
 * Area as its default marker, and after the base axis setup it turns off gap alignment on the X
 * and X-prime axes when they are present.
 */
using System;
using System.Collections;
using System.Drawing.Drawing2D;

using SolvoTro.IxsaVex;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// ChartTypeCommon2DArea charttype .
	/// </summary>
	[CLSCompliant(true)]
	internal class ChartTypeCommon2DArea : ChartTypeCommon2DCategory
	{
		public ChartTypeCommon2DArea()
		{

		}

		public override ChartType GetChartType()
		{
			return ChartType.Area2D;
		}

		public override MarkerType GetDefaultMarkerType()
		{
			return MarkerType.Area;
		}

		public override void ReconcileAxisProperties(Hashtable axisMap)
		{
			base.ReconcileAxisProperties(axisMap);

			AxisX axisX = (AxisX) axisMap[AxisTypes.X];

			if (axisX != null)
			{
				//Force gaps on side
				axisX.IsGapAligned = false;
			}

			axisX = (AxisX) axisMap[AxisTypes.XPrime];

			if (axisX != null)
			{
				//Force gaps on side
				axisX.IsGapAligned = false;
			}
		}
	}
}
