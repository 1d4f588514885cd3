using System;
using System.Collections;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The base of every trend: a calculation over one SeriesComponent of the series drawing that
	/// holds it, redone by RecalcTrendIfNeeded when the plotted range changes, and drawn by a
	/// TrendVisualBase object that GenerateDrawingObjects adds to the grid's trend list.
	/// </summary>
	[CLSCompliant(true)]
	public class TrendBase : PropertyObject
	{
		#region PropertyFields
		/// <summary>
		/// Set by SeriesDrawing.AddTrend.
		/// </summary>
		internal SeriesDrawing seriesDrawing = null;
		internal SeriesComponent seriesComponent;
		internal Line propLineProperties = new Line(System.Drawing.Color.Black, 1);
		private int lastStartDataPoint = -1;
		private int lastEndDataPoint = -1;
		#endregion

		#region PublicProperties
		/// <summary>
		/// The specific type of the TrendBase subclass instance being inspected.
		/// </summary>
		[System.ComponentModel.ReadOnly(true)]
		public virtual TrendType Trendtype
		{ get{ return TrendType.Mean; } }

		/// <summary>
		/// The line the trend is drawn with.
		/// </summary>
		public Line LineProperties
		{
			get{return propLineProperties;}
			set{propLineProperties = value;}
		}

		/// <summary>
		/// The series drawing this trend belongs to.
		/// </summary>
		public SeriesDrawing SeriesDrawing
		{ get{return seriesDrawing;} }
		#endregion

		#region Constructors
		public TrendBase(SeriesComponent seriesComp)
		{
			seriesComponent = seriesComp;
		}
		#endregion

		#region Methods
		/// <summary>
		/// Recalculates the trend when the data point range differs from the last one calculated,
		/// or always when force is set (the data may have changed).
		/// </summary>
		internal void RecalcTrendIfNeeded(int startDataPoint, int endDataPoint, bool force)
		{
			if (force || startDataPoint != lastStartDataPoint || endDataPoint != lastEndDataPoint)
			{
				lastStartDataPoint = startDataPoint;
				lastEndDataPoint = endDataPoint;
				RecalcTrend(startDataPoint, endDataPoint);
			}
		}

		/// <summary>
		/// The recalculation routine that will be called by RecalcTrendIfNeeded.
		/// </summary>
		protected virtual void RecalcTrend(int startDataPoint, int endDataPoint)
		{
		}

		/// <summary>
		/// Adds the trend's visual object to the list.
		/// </summary>
		public virtual void GenerateDrawingObjects(ArrayList visObjList, AxisX xAxis, AxisY yAxis)
		{
		}
		#endregion
	}
}
