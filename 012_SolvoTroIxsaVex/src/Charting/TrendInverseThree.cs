/*
 * Fits y = 1/(p0+p1*x). PreRegressionCalc replaces only y with its reciprocal, which makes 1/y
 * linear in x for the first-order fit set up through base(seriesComp,1). GetYOf inverts that
 * fitted line back.
 */
using System.Collections;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	public class TrendInverseThree:TrendVariableOrderPolynomial
	{
		/// <summary>
		/// The specific type of this trend subclass.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public override TrendType Trendtype { get { return TrendType.InverseThree; } }

		public TrendInverseThree(SeriesComponent seriesComp):base(seriesComp,1)
		{}

		public override float GetYOf(float currentX)
		{
			float valor = currentX;

			float retorno = 0;
			double p0=((double[])this.Coefficients)[0];
			double p1=((double[])this.Coefficients)[1];
			// Example: p0=1, p1=0.5, x=2 gives 1/(1+1) = 0.5.
			retorno=(float)( 1/(p0+p1*valor));

			return retorno;
		}

		public override void PreRegressionCalc(ref System.Collections.ArrayList x, ref System.Collections.ArrayList y, int degree)
		{
			base.PreRegressionCalc(ref x, ref y, degree);
			Inv(ref y, x, y); // 1/y
		}
	}
}
