using System;
using System.Collections;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A float value trend that returns the standard deviation of a series component.
	/// </summary>
	[CLSCompliant(true)]
	public class TrendStandardDeviation : TrendBase
	{
		#region PropertyFields
		/// <summary>
		/// The standard deviation of the plotted datapoint values.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public double StandardDeviation
		{ get{return propStdDev;} }
		/// <summary>
		/// Stays 0 when fewer than two visible points exist.
		/// </summary>
		internal double propStdDev=0;

		/// <summary>
		/// The mean of the plotted datapoint values.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public double Mean
		{ get{return propMean;} }
		internal double propMean=0;

		/// <summary>
		/// The number of standard deviations between the top/bottom deviation lines and the mean.
		/// Valid range: [0,infinity]
		/// 0 means that the top and bottom deviation lines will both be at the mean.
		/// </summary>
		[System.ComponentModel.ReadOnly(false)]
		public int NumberOfDevs
		{ 
			get{return propNumberOfDevs;} 
			// Negative values are silently ignored, keeping the previous value.
			set{if(value>=0){propNumberOfDevs=value;}}
		}
		internal int propNumberOfDevs=1;
		#endregion

		#region PublicProperties
		/// <summary>
		/// The Specific type of the TrendBase subclass instance being inspected.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public override TrendType Trendtype
		{ get{ return TrendType.StandardDeviation; }	}
		#endregion

		#region Constructors
		public TrendStandardDeviation (SeriesComponent seriesComp):base(seriesComp)
		{
		}
		/// <summary>
		/// Goes through the setter, so a negative numberOfDevs leaves the default of 1.
		/// </summary>
		public TrendStandardDeviation (SeriesComponent seriesComp,int numberOfDevs):base(seriesComp)
		{NumberOfDevs=numberOfDevs;}
		#endregion

		#region Methods
		/// <summary>
		/// The recalculation routine that will be called by RecalcTrendIfNeeded.
		/// </summary>
		protected override void RecalcTrend(int startDataPoint,int endDataPoint)
		{
			double sum=0;
			int count=0;
			Series ser=seriesDrawing.GetSeries();
			// Visible values are collected so a second pass can compute deviations once the mean
			// is known.
			ArrayList al=new ArrayList();

			try
			{
				for(int i=startDataPoint;i<=endDataPoint;++i)
				{
					if(seriesDrawing.IsDataPointVisible(i))
					{
						sum+=ser.GetValue(seriesComponent,i);
						++count;
						al.Add(ser.GetValue(seriesComponent,i));
					}
				}
				// At least two points are required because the sample formula divides by count-1.
				if(count>1)
				{
					propMean=sum/count;
					sum=0;
					// Overwrites the stored values with squared deviations, reusing al.
					for(int i=0;i<al.Count;++i){al[i]=Math.Pow(((double)al[i])-propMean,2);sum+=((double)al[i]);}
					// Sample standard deviation; example: values 2,4,6 give mean 4, squares
					// 4+0+4=8, sqrt(8/2)=2.
					propStdDev=Math.Sqrt(sum/(count-1));
				}else
				{
					propStdDev=0;
					propMean=0;
				}
			}catch(Exception)
			{
			}
		}

		public override void GenerateDrawingObjects(ArrayList visObjList, AxisX xAxis, AxisY yAxis)
		{
			TrendVisualStandardDeviation j=new TrendVisualStandardDeviation(this,xAxis,yAxis);
			visObjList.Insert(0,j);
		}
		#endregion
	}
}
