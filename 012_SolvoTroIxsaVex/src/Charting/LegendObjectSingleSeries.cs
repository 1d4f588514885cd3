/*
 * Provides a legend entry for one data point of a series, labeled with the primary axis label at
 * the entry's data point index instead of the series name, while color and painting follow
 * LegendObject.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for LegendObjectSingleSeries.
	/// </summary>
	public class LegendObjectSingleSeries : LegendObject
	{
		private AxisBase primaryAxis;

                public LegendObjectSingleSeries(Legend newLegend, SeriesDrawing newSeriesDrawing, ChartTypeBase chartTypeHelper, int newDatapointIndex, AxisBase axis) : base(newLegend, newSeriesDrawing, chartTypeHelper, newDatapointIndex)
		{
			primaryAxis = axis;
		}

		public override String GetName()
		{
			String myName = "";
				myName = primaryAxis.GetLabel(datapointIndex);
			return myName;
		}
	}
}
