using System;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A moving average trend that is set to where the point currently has the average status.
	/// </summary>
	[CLSCompliant(true)]
	public class TrendMovingAvgBeg : TrendMovingAvgBase
	{
		#region PublicProperties
		/// <summary>
		/// The specific type of this trend subclass.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public override TrendType Trendtype { get { return TrendType.MovingAverageBegPoint; } }
		#endregion

		#region Constructors
		/// <summary>
		/// number is passed to the base unchanged; this class adds only its trend type.
		/// </summary>
		public TrendMovingAvgBeg(SeriesComponent seriesComp,int number):base(seriesComp,number)
		{}
		/// <summary>
		/// The tension overload forwards the tension value to the base as well.
		/// </summary>
		public TrendMovingAvgBeg(SeriesComponent seriesComp,int number,float tension):base(seriesComp,number,tension)
		{}
		#endregion
	}
}
