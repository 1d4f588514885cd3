namespace SolvoTro.IxsaVex.Charting
{
	using System.ComponentModel;
	using System;
	using SolvoTro.IxsaVex.SeriesData;
	using System.ComponentModel.Design.Serialization;
	using System.Xml;


	/// <summary>
	/// Category-mode X axis for 3D charts that carries the bar gap and the Pareto flag, and can map
	/// drawing positions to a sorted order of data points.
	/// </summary>
	[BrowsableAttribute(true)]
	public class Axis3DX : Axis3DLinear
	{
		/***********************************************************************
			Class Properties/Fields**********************************************
		***********************************************************************/
		#region Properties

		[NotifyParentPropertyAttribute(true)] 
		[DescriptionAttribute("Determines the size of the gap between the sets of bars (0 to 100).")]
		[DefaultValueAttribute(20)] 
		public int BarGap
		{
			get { return barGap; }
			set 
			{
				// The value is stored as given; nothing here holds it to the 0 to 100 range the
				// description names.
				barGap = value;
				// Every setter raises a layout recalculation so the chart redraws with the new
				// setting.
				FireRecalcLayoutEvent();
			}
		}
		internal int barGap = 20;

		/***********************************************************************
			This property will tell the axis that the first series intends to
			be sorted by increasing values, going left to right.
		***********************************************************************/
		/// <summary>
		/// Sorts chart data point values in the first series if set to true.
		/// </summary>
		[DescriptionAttribute("Sorts chart data point values in the first series if set to true.")]
		[DefaultValueAttribute(false)]
		[NotifyParentPropertyAttribute(true)]
		public bool IsPareto
		{
			get { return propIsPareto; }
			set 
			{
				propIsPareto = value;
				FireRecalcLayoutEvent();
			}

		} 
		internal bool propIsPareto = false;
		#endregion


		/***********************************************************************
			Class Constructor(s)*************************************************
		***********************************************************************/
		#region Constructor(s)
		/// <summary>
		/// Initializes a new instance of the Axis3DX class with default characteristics.
		/// </summary>
		public Axis3DX()
		{
			// The X axis starts in category mode, so each data point takes one slot instead of a
			// numeric position.
			AxisMode = AxisMode.Category;
		}
		#endregion


		/***********************************************************************
			Class Methods********************************************************
		***********************************************************************/
		#region Methods
		private int[] sortedDataPoints = null;
		private int startDataPoint = 0;

		/// <summary>
		/// The array maps a position relative to start onto a data point index; the array is kept
		/// as given, not copied.
		/// </summary>
		internal void SetSortedDataPoints( int[] array, int start )
		{
			sortedDataPoints = array;
			startDataPoint = start;
		}

		/// <summary>
		/// Once cleared, GetSortedDataPoint hands every index back unchanged.
		/// </summary>
		internal void ClearSortedDataPoints()
		{
			 sortedDataPoints = null;
			 startDataPoint = 0;
		}

		/// <summary>
		/// Maps a data point index through the sorted order. With start 5 and array {7, 5, 6},
		/// point 5 gives 7 and point 7 gives 6.
		/// </summary>
		internal int GetSortedDataPoint(int dataPoint)
		{
			if (sortedDataPoints == null )
			{
				return dataPoint;
			}
			// The array is indexed from startDataPoint, so the offset is taken off before the
			// lookup.
			int index = dataPoint - startDataPoint;
			if ( index >= 0 && index < sortedDataPoints.Length)
			{
				return sortedDataPoints[index];
			}			
			//else it's a dataPoint outside the drawing set, just return original point, it won't be processed anyway
			return dataPoint;
		}

		/// <summary>The <see cref="SeriesComponent"/> of the axis.</summary>
		/// <returns>SeriesComponent</returns>
		public override SeriesComponent GetSeriesComponentType()
		{
			return SeriesComponent.X;
		}

		/// <summary>What <see cref="AxisTypes"/> this axis is.</summary>
		/// <returns>AxisTypes</returns>
		public override AxisTypes GetAxisType()
		{
			return AxisTypes.X3D;
		}
 
		/// <summary>
		/// Serializes the Axis3DX Axiss properties to an XML file.
		/// </summary>
		/// <param name="writer">A System.Xml.XmlTextWriter for writing to the command file.</param>
		/// <param name="flags">A flags enum used for determining what data to include in the command file.</param>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			// Any write failure is swallowed, so a template may end up with only some of the
			// elements.
			try
			{
				// write all Axis3DX properties here.
				writer.WriteElementString("barGap", BarGap.ToString());
				// The element order here must match the read order in SerializeFromElement,
				// because the reader takes elements in sequence.
				writer.WriteElementString("isPareto", IsPareto.ToString());
			}
			catch(Exception)
			{
			}
		}
		
		/// <summary>
		/// Deserializes the Axis3DX Axis properties from an XML file.
		/// </summary>
		/// <param name="reader">A System.Xml.XmlTextReader to receive command file access for this Axis3DX.</param>
		/// <param name="flags">A flags enum used when determining how to deserialize from the file.</param>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			// A bad or missing element stops the read at that point and leaves the remaining
			// properties unchanged.
			try
			{
				// read all Axis3DX properties here.
				BarGap = System.Convert.ToInt32(reader.ReadElementString("barGap"));
				// Parsed with the current culture, the same way the writer formatted it.
				IsPareto = Convert.ToBoolean(reader.ReadElementString("isPareto"));
			}
			catch(Exception)
			{
			}
		}

		public override string ToString()
		{
			return "Axis3DX";
		}
		#endregion

	}
}
