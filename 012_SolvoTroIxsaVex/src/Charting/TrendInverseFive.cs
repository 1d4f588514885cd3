using System;
using System.Collections;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Fits y = 1/(p0+p1*x)^2 by regressing 1/sqrt(y) linearly against x, so y must be positive.
	/// </summary>
	public class TrendInverseFive:TrendVariableOrderPolynomial
	{
		/// <summary>
		/// The specific type of this trend subclass.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public override TrendType Trendtype { get { return TrendType.InverseFive; } }

		public TrendInverseFive(SeriesComponent seriesComp):base(seriesComp,1)
		{}

		public override float GetYOf(float currentX)
		{
			float valor = currentX;

			float retorno = 0;
			double p0=((double[])this.Coefficients)[0];
			double p1=((double[])this.Coefficients)[1];
			// Example: p0=1, p1=1, x=1 gives 1/(2^2) = 0.25.
			retorno=(float)( 1/Math.Pow(p0+p1*valor,2));

			return retorno;
		}

		public override void PreRegressionCalc(ref System.Collections.ArrayList x, ref System.Collections.ArrayList y, int degree)
		{
			// Convert values so as to make them "linear"
			base.PreRegressionCalc(ref x, ref y, degree);
			// Root must run before Inv so the fitted values become 1/sqrt(y), not sqrt(1/y) on a
			// different scale.
			Root(ref y, x, y); // sqrt y
			Inv(ref y, x, y);  //  1/sqrt(y)
		}
	}
}
