using System;
using System.Collections;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A moving average over a window of Number visible points; the derived classes say at which
	/// point of the window each average is placed (the beginning for TrendMovingAvgBeg).
	/// </summary>
	[CLSCompliant(true)]
	public class TrendMovingAvgBase : TrendBase
	{
		#region PropertyFields
		internal int propNumber = 2;
		internal float propTension = 0.5f;
		/// <summary>
		/// One average per window, in data point order; empty when there are fewer points than Number.
		/// </summary>
		internal ArrayList averages = new ArrayList();
		#endregion

		#region PublicProperties
		/// <summary>
		/// The number of points averaged.
		/// </summary>
		public int Number
		{ get{return propNumber;} }

		/// <summary>
		/// Tension of the curve through the averages.
		/// </summary>
		public float Tension
		{ get{return propTension;} }
		#endregion

		#region Constructors
		public TrendMovingAvgBase(SeriesComponent seriesComp, int number) : base(seriesComp)
		{
			propNumber = number;
		}
		public TrendMovingAvgBase(SeriesComponent seriesComp, int number, float tension) : base(seriesComp)
		{
			propNumber = number;
			propTension = tension;
		}
		#endregion

		#region Methods
		protected override void RecalcTrend(int startDataPoint, int endDataPoint)
		{
			averages = new ArrayList();
			try
			{
				Series ser = seriesDrawing.GetSeries();
				ArrayList values = new ArrayList();
				for (int i = startDataPoint; i <= endDataPoint; ++i)
				{
					if (seriesDrawing.IsDataPointVisible(i))
					{
						values.Add(ser.GetValue(seriesComponent, i));
					}
				}
				double sum = 0;
				for (int i = 0; i < values.Count; i++)
				{
					sum += (double)values[i];
					if (i >= propNumber)
					{
						sum -= (double)values[i - propNumber];
					}
					if (i >= propNumber - 1)
					{
						averages.Add(sum / propNumber);
					}
				}
			}
			catch (Exception)
			{
			}
		}

		public override void GenerateDrawingObjects(ArrayList visObjList, AxisX xAxis, AxisY yAxis)
		{
			TrendVisualMovingAvg j = new TrendVisualMovingAvg(this, xAxis, yAxis);
			visObjList.Insert(0, j);
		}
		#endregion
	}
}
