using System;
using System.Collections;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Fits y = p0*x^p1 by regressing ln y against ln x, so x and y must be positive.
	/// </summary>
	public class TrendPower:TrendVariableOrderPolynomial
	{
		/// <summary>
		/// The specific type of this trend subclass.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public override TrendType Trendtype { get { return TrendType.Power; } }

		public TrendPower(SeriesComponent seriesComp) :base(seriesComp,1)
		{}

		public override float GetYOf(float currentX)
		{
			float valor = currentX;

			float retorno = 0;
			double p0=((double[])this.Coefficients)[0];
			double p1=((double[])this.Coefficients)[1];
			// Example: p0=2, p1=3, x=2 gives 16.
			retorno=(float)( p0*Math.Pow(valor,p1));

			return retorno;
		}

		public override void PreRegressionCalc(ref System.Collections.ArrayList x, ref System.Collections.ArrayList y, int degree)
		{
			// Convert values so as to make them "linear"
			base.PreRegressionCalc(ref x, ref y, degree);
			// Both axes are log transformed, making the slope the exponent p1 directly.
			Log(ref x, x, y); // ln x
			Log(ref y, x, y); // ln y
		}

		public override void PostRegressionCalc(ref double[] coeffecientArray)
		{
			// account for the back-transformation
			coeffecientArray[0]=Math.Exp(((double)coeffecientArray[0]));
		}
	}
}
