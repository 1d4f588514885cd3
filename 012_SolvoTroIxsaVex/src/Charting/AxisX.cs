namespace SolvoTro.IxsaVex.Charting
{
	using System;
	using System.Collections;
	using System.ComponentModel ;
	using System.Drawing;
	using System.Drawing.Design;
	using System.Xml;
	using System.Security.Permissions;


	/// <summary>
	/// AxisX defines the primary X axis for linear cartesian charts, edit by changing the BarGap property.
	/// </summary>
	[TypeConverter(typeof (AxisConverter))]
	[Description("Expand to see Axis properties")]
	[Browsable(true)]
	public class AxisX : Axis2DLinear
	{
		/// <summary>
		/// Backing fields for the bar layout and Pareto properties. They are saved and loaded
		/// through the XML serialization methods below.
		/// </summary>
		internal bool propIsPareto = false ;
		private int barGap = 20 ;
		private int barOverlap = 0;
		private bool isOverlappedFirstOnTop = false ;
		/// <summary>
		/// Set by SetSortedDataPoints. The array is indexed from startDataPoint, not from 0.
		/// </summary>
		int[] sortedDataPoints = null ;
		int startDataPoint = 0 ;
		/// <summary>
		/// Determines the gap between the groups of bars.
		/// Gap is relative to no gap.  Valid values are between 0 and 100
		/// </summary>
		[Description("Determines the size of the gap between the sets of bars (0 to 100).")][NotifyParentProperty(true)]
		[DefaultValue(20)]
		public int BarGap
		{
			set
			{
				this.barGap = value ;
				FireRecalcLayoutEvent() ;
			}
			get
			{
				return this.barGap ;
			}
		}
		/// <summary>
		/// Determines the amount of overlap between bars within each bar group.
		/// Gap is relative to 100% overlap.  Valid values are between 0 and 100
		/// </summary>
		[Description("Determines amount of bar overlap (0 to 100).")][NotifyParentProperty(true)]
		[DefaultValue(0)]
		public int BarOverlap
		{
			set
			{
				this.barOverlap = value ;
				FireRecalcLayoutEvent() ;
			}
			get
			{
				return barOverlap ;
			}
		}
		/// <summary>
		/// Determines the direction bar will overlap.
		/// False -- first bar is on top.
		/// True -- last bar is on top.
		/// </summary>
		[Description("Determines the direction bar will overlap.")][NotifyParentProperty(true)]
		[DefaultValue(false)]
		public bool IsOverlappedFirstOnTop
		{
			set
			{
				this.isOverlappedFirstOnTop = value ;
				FireRecalcLayoutEvent() ;
			}
			get
			{
				return isOverlappedFirstOnTop ;
			}
		}
		/// <summary>
		/// Determines whether the chart data point values should be sorted.
		/// If the value is set to true, the chart data points for the first series are sorted, all other series
		/// will have thier data sorted bases on the value from the sorted first series data points.
		/// </summary>
		[Description("Sorts chart data point values in the first series if set to true.")][NotifyParentProperty(true)]
		[DefaultValue(false)]
		public bool IsPareto
		{
			set
			{
				propIsPareto = value ;
				FireRecalcLayoutEvent() ;
			}
			get
			{
				return propIsPareto ;
			}
		}
		/// <summary>
		/// Axis X constructor.
		/// </summary>
		public AxisX()
		{
			// The primary X axis starts in category mode with labels centred below the axis.
			this.AxisMode = AxisMode.Category;
			LabelProperties.HorizontalAlignment  = StringAlignment.Center ;
			LabelProperties.VerticalAlignment =	StringAlignment.Near ;
			isHorizontal=true;
		}
		internal void SetSortedDataPoints(int[] array, int start)
		{
			this.sortedDataPoints = array ;
			this.startDataPoint = start ;
		}
		internal void ClearSortedDataPoints()
		{
			this.sortedDataPoints = null ;
			this.startDataPoint = 0 ;
		}

		/// <summary>
		/// Maps a data point through the sorted order. For example, start 5 and array {7,5,6} map
		/// point 6 (index 1) to 5. Points outside the array, or any point when no array is set, are
		/// returned unchanged.
		/// </summary>
		internal int GetSortedDataPoint(int dataPoint)
		{
			if (this.sortedDataPoints == null)
			{
				return dataPoint ;
			}
			int index = dataPoint - this.startDataPoint ;
			if (index >= 0 && index < this.sortedDataPoints.Length)
			{
				// return the sorted data point
				return this.sortedDataPoints[index] ;
			}
			return dataPoint ;
		}

		#region overload meethods
		/// <summary>
		/// Returns the type of SeriesComponent being represented by this axis.
		/// For example the SeriesComponent's that a Y axis uses are SeriesType.X
		/// </summary>
		/// <returns>SeriesComponent</returns>
		public override SeriesData.SeriesComponent GetSeriesComponentType()
		{
			return SolvoTro.IxsaVex.SeriesData.SeriesComponent.X ;
		}

		/// <summary>
		/// Used to inform the Axis to pay attenion to the given IDataAttributes object.
		/// This is an ACCEPT -- REJECT in that it assumes all are rejected except the one that it needs.
		/// </summary>
		/// <param name="seriesDrawing">The seriesDrawing being tested</param>
		public override bool DoesSeriesBelongToAxis(SeriesDrawing seriesDrawing)
		{
			// Every series not flagged for XPrime belongs to this axis.
			return !seriesDrawing.MapToXPrime ;
		}
		/// <summary>
		/// Call back method specifically for Axis objects.  This signifies those derived because the signature is a little
		/// different from the GenerateDrawingObjects method found in the parent classes.
		/// </summary>
		/// <param name="visualGridObjList">The list of objects to add the VisualGrid objects to created by this call</param>
		/// <param name="visualAxisList">The list of objects ot add the VisualAxis to create by this call</param>
		/// <param name="axisMap">Map of the chart.  used to obtain access to other axis' if required</param>
		public override void GenerateDrawingObjects(System.Collections.ArrayList visualGridObjList,System.Collections.ArrayList visualAxisList,System.Collections.Hashtable axisMap)
		{
			try
			{
				// we grab axis Y here, instead of AxisXPrime, because the call to this is
				// generated by AxisY
				Axis2DLinear axisDependant = (Axis2DLinear)axisMap[AxisTypes.Y] ;
				// If there is no Y axis in the map, nothing is drawn for this axis.
				if (axisDependant != null)
				{
					GenerateDependantAxisDrawingObject(axisDependant, visualGridObjList, visualAxisList) ;

				}
			}
			catch (System.Exception )
			{
			}
		}
		/// <summary>
		/// Returns a type defining what type of axis this is.
		/// </summary>
		/// <returns>AxisTypes</returns>
		public override AxisTypes GetAxisType()
		{
			return AxisTypes.X ;
		}

		#endregion
		#region component serialization methods
		/// <summary>
		/// Serializes the current properties to the passed in XmlTextWriter.
		/// </summary>
		/// <param name="writer"></param>
		/// <param name="flags"></param>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				base.SerializeToElement(writer, flags);
				// Element order must match the reads in SerializeFromElement.
				writer.WriteElementString("barGap", this.BarGap.ToString()) ;
				writer.WriteElementString("barOverlap", this.BarOverlap.ToString()) ;

				writer.WriteElementString("isOverlappedFirstOnTop", this.IsOverlappedFirstOnTop.ToString()) ;
				writer.WriteElementString("isPareto", this.IsPareto.ToString()) ;

			}
			catch (System.Exception )
			{
			}
		}

		/// <summary>
		/// Serializes the properties from the passed in XmlTextReader to the current object.
		/// </summary>
		/// <param name="reader"></param>
		/// <param name="flags"></param>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				base.SerializeFromElement(reader, flags);

				// If any read fails, the remaining elements are skipped. bool.ToString writes
				// "True" or "False", which Convert.ToBoolean reads back.
				this.BarGap = Convert.ToInt32(reader.ReadElementString("barGap"));
				this.BarOverlap = Convert.ToInt32(reader.ReadElementString("barOverlap"));

				this.IsOverlappedFirstOnTop = Convert.ToBoolean(reader.ReadElementString("isOverlappedFirstOnTop"));
				this.IsPareto =Convert.ToBoolean(reader.ReadElementString("isPareto"));
			}
			catch (System.Exception )
			{
			}
		}
		
		#endregion
		/// <summary>
		/// To string method
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			return "AxisX";
		}
	}
}
