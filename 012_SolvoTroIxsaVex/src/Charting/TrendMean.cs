using System;
using System.Collections;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A float value trend that returns the mean of the plotted values of a SeriesComponent.
	/// </summary>
	[CLSCompliant(true)]
	public class TrendMean : TrendBase
	{
		#region PropertyFields
		/// <summary>
		/// Stays 0 when no point in the range is visible.
		/// </summary>
		internal double propMean=0;
		#endregion

		#region PublicProperties
		/// <summary>
		/// The mean of the plotted datapoint values.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public double Mean
		{ get{return propMean;} }
		
		/// <summary>
		/// The Specific type of the TrendBase subclass instance being inspected.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public override TrendType Trendtype
		{ get{ return TrendType.Mean; }	}
		#endregion

		#region Constructors
		public TrendMean (SeriesComponent seriesComp):base(seriesComp)
		{
		}
		#endregion

		#region Methods
		/// <summary>
		/// The recalculation routine that will be called by RecalcTrendIfNeeded.
		/// </summary>
		protected override void RecalcTrend(int startDataPoint,int endDataPoint)
		{
			// Only visible points between start and end, inclusive, enter the mean.
			double sum=0;
			int count=0;
			Series ser=seriesDrawing.GetSeries();
			try{
				for(int i=startDataPoint;i<=endDataPoint;++i)
				{
					if(seriesDrawing.IsDataPointVisible(i))
					{
						sum+=ser.GetValue(seriesComponent,i);
						++count;
					}
				}
				// An empty visible range gives 0 rather than NaN.
				if(count>0){propMean=sum/count;}else{propMean=0;}
			}catch(Exception)
			{
			}
		}

		public override void GenerateDrawingObjects(ArrayList visObjList, AxisX xAxis, AxisY yAxis)
		{
			TrendVisualMean j=new TrendVisualMean(this,xAxis,yAxis);
			// Inserting at index 0 places the trend ahead of objects already in the list.
			visObjList.Insert(0,j);
		}
		#endregion
	}
}
