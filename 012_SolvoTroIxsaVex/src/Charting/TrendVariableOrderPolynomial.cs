using System;
using System.Collections;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A least squares polynomial fit y = c0 + c1*x + ... + cn*x^n of the plotted points. Derived
	/// trends turn their curve into this linear form in PreRegressionCalc (with Inv, Log, Root and
	/// Prod) and turn the fitted coefficients back in PostRegressionCalc.
	/// </summary>
	[CLSCompliant(true)]
	public class TrendVariableOrderPolynomial : TrendBase
	{
		#region PropertyFields
		internal int propDegree = 1;
		/// <summary>
		/// Null until a fit succeeds.
		/// </summary>
		internal double[] propCoefficients = null;
		#endregion

		#region PublicProperties
		[System.ComponentModel.ReadOnly(true)]
		public override TrendType Trendtype
		{ get{ return TrendType.VariableOrderPolynomial; } }

		/// <summary>
		/// The order of the polynomial.
		/// </summary>
		public int Degree
		{ get{return propDegree;} }

		/// <summary>
		/// The coefficients, lowest power first; null when the fit failed.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public double[] Coefficients
		{ get{return propCoefficients;} }
		#endregion

		#region Constructors
		public TrendVariableOrderPolynomial(SeriesComponent seriesComp, int degree) : base(seriesComp)
		{
			propDegree = degree;
		}
		#endregion

		#region Methods
		/// <summary>
		/// The value of the fitted polynomial at currentX.
		/// </summary>
		public virtual float GetYOf(float currentX)
		{
			double y = 0;
			double xPow = 1;
			for (int i = 0; i < propCoefficients.Length; i++)
			{
				y += propCoefficients[i] * xPow;
				xPow *= currentX;
			}
			return (float)y;
		}

		/// <summary>
		/// Turns the plotted values into the form the linear regression fits; the polynomial
		/// itself needs no change.
		/// </summary>
		public virtual void PreRegressionCalc(ref ArrayList x, ref ArrayList y, int degree)
		{
		}

		/// <summary>
		/// Turns the fitted coefficients back into those of the trend's own curve.
		/// </summary>
		public virtual void PostRegressionCalc(ref double[] coeffecientArray)
		{
		}

		/// <summary>
		/// Fits the visible points in the range: X is the X component where the series has one,
		/// else the data point index.
		/// </summary>
		protected override void RecalcTrend(int startDataPoint, int endDataPoint)
		{
			propCoefficients = null;
			try
			{
				Series ser = seriesDrawing.GetSeries();
				bool hasX = ser.HasComponent(SeriesComponent.X);
				ArrayList x = new ArrayList();
				ArrayList y = new ArrayList();
				for (int i = startDataPoint; i <= endDataPoint; ++i)
				{
					if (seriesDrawing.IsDataPointVisible(i))
					{
						x.Add(hasX ? ser.GetValue(SeriesComponent.X, i) : (double)i);
						y.Add(ser.GetValue(seriesComponent, i));
					}
				}
				PreRegressionCalc(ref x, ref y, propDegree);
				double[] coefficients = Regress(x, y, propDegree);
				if (coefficients != null)
				{
					PostRegressionCalc(ref coefficients);
				}
				propCoefficients = coefficients;
			}
			catch (Exception)
			{
				propCoefficients = null;
			}
		}

		/// <summary>
		/// Solves the normal equations of the least squares fit; null with too few points or a
		/// singular system.
		/// </summary>
		internal static double[] Regress(ArrayList x, ArrayList y, int degree)
		{
			int n = degree + 1;
			if (x.Count < n)
			{
				return null;
			}
			double[,] a = new double[n, n + 1];
			for (int k = 0; k < x.Count; k++)
			{
				double xv = (double)x[k];
				double yv = (double)y[k];
				for (int r = 0; r < n; r++)
				{
					for (int c = 0; c < n; c++)
					{
						a[r, c] += Math.Pow(xv, r + c);
					}
					a[r, n] += yv * Math.Pow(xv, r);
				}
			}
			for (int col = 0; col < n; col++)
			{
				int pivot = col;
				for (int r = col + 1; r < n; r++)
				{
					if (Math.Abs(a[r, col]) > Math.Abs(a[pivot, col])) pivot = r;
				}
				if (Math.Abs(a[pivot, col]) < 1e-12)
				{
					return null;
				}
				for (int c = 0; c <= n; c++)
				{
					double t = a[col, c]; a[col, c] = a[pivot, c]; a[pivot, c] = t;
				}
				for (int r = 0; r < n; r++)
				{
					if (r == col) continue;
					double f = a[r, col] / a[col, col];
					for (int c = col; c <= n; c++)
					{
						a[r, c] -= f * a[col, c];
					}
				}
			}
			double[] result = new double[n];
			for (int r = 0; r < n; r++)
			{
				result[r] = a[r, n] / a[r, r];
			}
			return result;
		}

		/// <summary>
		/// Replaces values by 1/value; points where value is 0 are dropped from x and y.
		/// </summary>
		protected static void Inv(ref ArrayList values, ArrayList x, ArrayList y)
		{
			Transform(ref values, x, y, 0);
		}

		/// <summary>
		/// Replaces values by ln(value); points where value is not positive are dropped from x and y.
		/// </summary>
		protected static void Log(ref ArrayList values, ArrayList x, ArrayList y)
		{
			Transform(ref values, x, y, 1);
		}

		/// <summary>
		/// Replaces values by sqrt(value); points where value is negative are dropped from x and y.
		/// </summary>
		protected static void Root(ref ArrayList values, ArrayList x, ArrayList y)
		{
			Transform(ref values, x, y, 2);
		}

		/// <summary>
		/// Replaces x by the products x*y.
		/// </summary>
		protected static void Prod(ref ArrayList x, ref ArrayList y)
		{
			ArrayList prod = new ArrayList(x.Count);
			for (int i = 0; i < x.Count; i++)
			{
				prod.Add((double)x[i] * (double)y[i]);
			}
			x = prod;
		}

		private static void Transform(ref ArrayList values, ArrayList x, ArrayList y, int op)
		{
			ArrayList result = new ArrayList(values.Count);
			for (int i = values.Count - 1; i >= 0; i--)
			{
				double v = (double)values[i];
				bool valid = (op == 0) ? v != 0 : (op == 1) ? v > 0 : v >= 0;
				if (valid)
				{
					result.Insert(0, (op == 0) ? 1 / v : (op == 1) ? Math.Log(v) : Math.Sqrt(v));
				}
				else
				{
					x.RemoveAt(i);
					y.RemoveAt(i);
				}
			}
			values = result;
		}

		public override void GenerateDrawingObjects(ArrayList visObjList, AxisX xAxis, AxisY yAxis)
		{
			TrendVisualVariableOrderPolynomial j = new TrendVisualVariableOrderPolynomial(this, xAxis, yAxis);
			visObjList.Insert(0, j);
		}
		#endregion
	}
}
