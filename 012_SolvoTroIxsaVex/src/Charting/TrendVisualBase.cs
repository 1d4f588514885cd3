using System;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The base of the trend visuals: the trend and the axes it is drawn against.
	/// </summary>
	public class TrendVisualBase : VisualGridObject
	{
		internal TrendBase trend = null;
		internal AxisX axisX = null;
		internal AxisY axisY = null;

		public TrendVisualBase(TrendBase trend, AxisX xAxis, AxisY yAxis)
		{
			this.trend = trend;
			this.axisX = xAxis;
			this.axisY = yAxis;
		}
	}
}
