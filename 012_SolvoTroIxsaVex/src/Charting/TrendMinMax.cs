using System;
using System.Collections;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A float value trend that returns the min and max of the plotted values of a series component.
	/// </summary>
	[CLSCompliant(true)]
	public class TrendMinMax : TrendBase
	{
		#region PropertyFields
		internal double propMin=0;
		internal double propMax=0;
		#endregion

		#region PublicProperties
		/// <summary>
		/// The Specific type of the TrendBase subclass instance being inspected.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public override TrendType Trendtype
		{ get{ return TrendType.MinMax; }	}

		/// <summary>
		/// The min of the plotted datapoint values.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public double Min
		{ get{return propMin;} }
		/// <summary>
		/// The max of the plotted datapoint values.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public double Max
		{ get{return propMax;} }
		#endregion

		#region Constructors
		public TrendMinMax (SeriesData.SeriesComponent seriesComp):base(seriesComp)
		{
		}
		#endregion

		#region Methods
		/// <summary>
		/// The recalculation routine that will be called by RecalcTrendIfNeeded.
		/// </summary>
		protected override void RecalcTrend(int startDataPoint,int endDataPoint)
		{
			// Resets both values so a failed lookup leaves 0 and 0 instead of stale values.
			propMin=0;
			propMax=0;
			try{
				// Unlike TrendMean, no visibility filter is applied here; the range goes straight
				// to FindMinMaxValues.
				seriesDrawing.GetSeries()
					.FindMinMaxValues(seriesComponent,startDataPoint,endDataPoint,out propMin,out propMax);
			}catch(Exception)
			{
			}
		}

		public override void GenerateDrawingObjects(ArrayList visObjList, AxisX xAxis, AxisY yAxis)
		{
			TrendVisualMinMax j=new TrendVisualMinMax(this,xAxis,yAxis);
			// Inserted at the front of the list, like the other trend visuals.
			visObjList.Insert(0,j);
		}
		#endregion
	}
}
