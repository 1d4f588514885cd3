using System.Collections;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Fits y = p0/(p1+x), rewritten as x*y = p0 - p1*y before the linear regression.
	/// </summary>
	public class TrendInverseTwo:TrendVariableOrderPolynomial
	{
		/// <summary>
		/// The specific type of this trend subclass.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public override TrendType Trendtype { get { return TrendType.InverseTwo; } }

		public TrendInverseTwo(SeriesComponent seriesComp):base(seriesComp,1)
		{}

		public override float GetYOf(float currentX)
		{
			float valor = currentX;

			float retorno = 0;
			double p0=((double[])this.Coefficients)[0];
			double p1=((double[])this.Coefficients)[1];
			retorno=(float)( p0/(p1+valor));

			return retorno;
		}

		public override void PreRegressionCalc(ref System.Collections.ArrayList x, ref System.Collections.ArrayList y, int degree)
		{
			base.PreRegressionCalc(ref x, ref y, degree);
			// Replaces the data with the product needed by the rewritten linear form.
			Prod(ref x, ref y);
		}


		public override void PostRegressionCalc(ref double[] coeffecientArray)
		{
			// Remark: The formal solution, once expressed again in terms of this function's
			// rank-1 coefficients, should be as follows:
			//			ret[1]=-1/coefficients[1]
			//			ret[0]=-coefficients[0]/coefficients[1]

			// account for division by zero in the case that there is no vertical asymptote 
			if(coeffecientArray[1]==0){coeffecientArray=null;return;}
			// The order matters: index 0 must be divided by the original slope before index 1 is
			// overwritten.
			coeffecientArray[0]=((double)coeffecientArray[0])/(-((double)coeffecientArray[1]));
			// Example: a fitted slope of -0.5 gives p1 = 2.
			coeffecientArray[1]=-1/((double)coeffecientArray[1]);
		}
	}
}
