using System;
using System.Drawing;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A spline fit trend.
	/// </summary>
	[CLSCompliant(true)]
	public class TrendSplineFit : TrendBase
	{
		#region PropertyFields
		/// <summary>
		/// Default tension of 0.5 applies when the single-argument constructor is used.
		/// </summary>
		internal float propTension=0.5f;

		/// <summary>
		/// Holds the spline points for the visual; this class never fills the array itself.
		/// </summary>
		internal PointF[] points;
		#endregion

		#region PublicProperties
		/// <summary>
		/// Tension of the spline fit.
		/// </summary>
		[System.ComponentModel.ReadOnly(false)]
		public float Tension
		{
			get{return propTension;}
			// Any float is accepted, with no range check.
			set{propTension=value;}
		}

		/// <summary>
		/// The Specific type of the TrendBase subclass instance being inspected.
		/// </summary>
		[System.ComponentModel.ReadOnly(false)]
		public override TrendType Trendtype
		{ get{ return TrendType.SplineFit; }	}
		#endregion

		#region Constructors
		public TrendSplineFit (SeriesComponent seriesComp):base(seriesComp)
		{}
		public TrendSplineFit (SeriesComponent seriesComp,float tension):base(seriesComp)
		{Tension=tension;}
		#endregion

		#region Methods
		public override void GenerateDrawingObjects(System.Collections.ArrayList visObjList, AxisX xAxis, AxisY yAxis)
		{
			// The visual takes this trend to read Tension and the spline points.
			TrendVisualSplineFit j=new TrendVisualSplineFit(this,xAxis,yAxis);
			visObjList.Insert(0,j);
		}
		#endregion
	}
}
