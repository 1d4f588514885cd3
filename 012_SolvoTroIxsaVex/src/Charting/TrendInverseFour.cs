/*
 * Fits y = x/(p0*x+p1). PreRegressionCalc replaces x and y with their reciprocals, so that 1/y =
 * p0 + p1/x becomes a straight line for the first-order fit set up through base(seriesComp,1).
 * GetYOf then evaluates the curve from the two fitted coefficients.
 */
using System.Collections;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	public class TrendInverseFour:TrendVariableOrderPolynomial
	{
		/// <summary>
		/// The specific type of this trend subclass.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public override TrendType Trendtype { get { return TrendType.InverseFour; } }

		public TrendInverseFour(SeriesComponent seriesComp) :base(seriesComp,1)
		{}
		public override float GetYOf(float currentX)
		{
			float valor = currentX;

			float retorno = 0;
			double p0=((double[])this.Coefficients)[0];
			double p1=((double[])this.Coefficients)[1];
			// Example: p0=1, p1=2, x=2 gives 2/(2+2) = 0.5.
			retorno=(float)( valor/(p0*valor+p1));

			return retorno;
		}

		public override void PreRegressionCalc(ref System.Collections.ArrayList x, ref System.Collections.ArrayList y, int degree)
		{
			base.PreRegressionCalc(ref x, ref y, degree);
			Inv(ref x,x, y); // 1/x
			Inv(ref y, x, y); // 1/y
		}
	}
}
