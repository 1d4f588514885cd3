/*
 * Fits y = p0 + p1/x. PreRegressionCalc replaces only x with its reciprocal, which makes y linear
 * in 1/x for the first-order fit set up through base(seriesComp,1). GetYOf evaluates the curve
 * with the two fitted coefficients.
 */
using System.Collections;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	public class TrendInverseOne:TrendVariableOrderPolynomial
	{
		/// <summary>
		/// The specific type of this trend subclass.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public override TrendType Trendtype { get { return TrendType.InverseOne; } }

		public TrendInverseOne(SeriesComponent seriesComp) :base(seriesComp,1)
		{}

		public override float GetYOf(float currentX)
		{
			float valor = currentX;

			float retorno = 0;
			double p0=((double[])this.Coefficients)[0];
			double p1=((double[])this.Coefficients)[1];
			// Example: p0=3, p1=4, x=2 gives 3 + 4/2 = 5.
			retorno=(float)( p0+p1/valor);

			return retorno;
		}

		public override void PreRegressionCalc(ref System.Collections.ArrayList x, ref System.Collections.ArrayList y, int degree)
		{
			base.PreRegressionCalc(ref x, ref y, degree);
			Inv(ref x, x, y); // 1/x
		}
	}
}
