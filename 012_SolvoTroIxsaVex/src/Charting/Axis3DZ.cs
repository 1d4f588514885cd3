namespace SolvoTro.IxsaVex.Charting
{
	using System.ComponentModel;
	using System;
	using SolvoTro.IxsaVex.SeriesData;
	using System.ComponentModel.Design.Serialization;
	using System.Xml;


	/// <summary>
	/// Depth axis for 3D charts, in category mode, carrying the bar gap and the bar depth to width
	/// ratio.
	/// </summary>
	[BrowsableAttribute(true)]
	public class Axis3DZ : Axis3DLinear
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
			get { return propBarGap; }
			set 
			{
				propBarGap = value;
				// The value is stored as given; the 0 to 100 range in the description is not
				// enforced here.
				FireRecalcLayoutEvent();
			}
		}
		internal int propBarGap = 20;


		/// <summary>
		/// Bar depth is this multiple of the bar width: 0.25 gives bars a quarter as deep as they
		/// are wide.
		/// </summary>
		[NotifyParentPropertyAttribute(true)] 
		[DescriptionAttribute("Determines how large bars will be in the z direction (e.g. 0.25, 1, 8, etc.)")]
		[DefaultValueAttribute(1.0F)] 
		public float BarDepthToWidthRatio
		{
			get { return propBarDepthToWidthRatio; }
			set 
			{
				propBarDepthToWidthRatio = value;
				FireRecalcLayoutEvent();
			}
		}
		internal float propBarDepthToWidthRatio = 1.0F;
		#endregion


		/***********************************************************************
			Class Constructor(s)*************************************************
		***********************************************************************/
		#region Constructor(s)
		/// <summary>
		/// Initializes a new instance of the Axis3DZ class with default characteristics.
		/// </summary>
		public Axis3DZ()
		{
			AxisMode = AxisMode.Category;
		}
		#endregion


		/***********************************************************************
			Class Methods********************************************************
		***********************************************************************/
		#region Methods

		/// <summary>The <see cref="SeriesComponent"/> of the axis.</summary>
		/// <returns>SeriesComponent</returns>
		public override SeriesComponent GetSeriesComponentType()
		{
			return SeriesComponent.Z;
		}

		/// <summary>What <see cref="AxisTypes"/> this axis is.</summary>
		/// <returns>AxisTypes</returns>
		public override AxisTypes GetAxisType()
		{
			return AxisTypes.Z3D;
		}

		/// <summary>
		/// Takes the axis range from the series data; in category mode the maximum becomes the last
		/// slot index.
		/// </summary>
		public override void ReconcileAxisToData( SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper, int startDataPoint, int endDataPoint)
		{
			try
			{
				// Reset first, so an exception inside GetAxisData leaves a zero range rather than
				// stale values.
				minAxisValueCalculated = 0;
				maxAxisValueCalculated = 0;
				this.totalDataPoints = 0;

				double min = 0;
				double max = 0;
				int totalDataPoints = 0;

				chartTypeHelper.GetAxisData(this, seriesDrawingList,startDataPoint,endDataPoint,out min, out max, out totalDataPoints);
				minAxisValueCalculated = min;
				maxAxisValueCalculated = max;
				this.totalDataPoints = totalDataPoints;

				if (AxisMode.Category == AxisMode)
				{
					// With 5 data points the slots are 0 to 4, so the maximum is 4; gap alignment
					// adds one, giving 5.
					maxAxisValueCalculated = totalDataPoints - 1;
					if (this.IsGapAligned)
						maxAxisValueCalculated += 1;
				}
				// An empty set falls back to 10 points and a maximum of 10, so the layout never
				// divides by a zero range.
				if (0 == totalDataPoints)
				{
					this.totalDataPoints = 10;
					maxAxisValueCalculated = 10;
				}
			}
			catch (Exception)
			{
		 	}
		}

		/// <summary>
		/// Serializes the Axis3DZ Axiss properties to an XML file.
		/// </summary>
		/// <param name="writer">A System.Xml.XmlTextWriter for writing to the command file.</param>
		/// <param name="flags">A flags enum used for determining what data to include in the command file.</param>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				// write all Axis3DZ properties here.
				writer.WriteElementString("barGap", BarGap.ToString());
				// The float is written with the invariant culture and read back with ReadNumber,
				// which also reads templates written before under the current culture.
				writer.WriteElementString("barDepthToWidthRatio", BarDepthToWidthRatio.ToString(System.Globalization.CultureInfo.InvariantCulture) );
			}
			catch(Exception)
			{
			}
		}
		
		/// <summary>
		/// Deserializes the Axis3DZ Axis properties from an XML file.
		/// </summary>
		/// <param name="reader">A System.Xml.XmlTextReader to receive command file access for this Axis3DZ.</param>
		/// <param name="flags">A flags enum used when determining how to deserialize from the file.</param>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				// read all Axis3DZ properties here.
				BarGap = System.Convert.ToInt32(reader.ReadElementString("barGap"));
				BarDepthToWidthRatio = (float)ReadNumber(reader.ReadElementString("barDepthToWidthRatio"));
			}
			catch(Exception)
			{
			}

		}

		public override string ToString()
		{
			return "Axis3DZ";
		}
		#endregion


	}
}
