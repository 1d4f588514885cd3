/*
 * Draws a trend's mean as one straight line across the whole world extent of the X axis, at the
 * mean's position on the Y axis; any failure leaves it undrawn.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Draws one line across the full X extent at the trend's Mean.
	/// </summary>
	public class TrendVisualMean : TrendVisualBase
	{
		public TrendVisualMean(TrendBase trend, AxisX xAxis, AxisY yAxis) : base(trend, xAxis, yAxis) {}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				float fy = axisY.TransformPoint(((TrendMean)trend).Mean);

				PointF p1 = new PointF();
				PointF p2 = new PointF();
				// On a vertical X axis the roles swap: the extent runs along Y and the mean's
				// position sets X.
				if (this.axisX.IsAxisHorizontal())
				{
					p1.X = this.axisX.GetMinWorldExtent();
					p2.X = this.axisX.GetMaxWorldExtent();
					p1.Y = p2.Y = fy;
				}
				else
				{
					p1.Y = this.axisX.GetMinWorldExtent();
					p2.Y = this.axisX.GetMaxWorldExtent();
					p1.X = p2.X = fy;
				}
				this.trend.LineProperties.PaintLine(e, p1, p2);
			}
			catch (System.Exception)
			{
			}
		}
	}
}
