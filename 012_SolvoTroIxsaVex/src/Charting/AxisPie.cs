namespace SolvoTro.IxsaVex.Charting
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Collections;
	using System.Xml;

	/// <summary>
	/// AxisPie defines the axis for controlling the angular display of the pie chart.
	/// </summary>
	[TypeConverter(typeof (AxisConverter))]
	[Description("Expand to see Axis properties")]
	[Browsable(true)]
	public class AxisPie : AxisBase
	{
		internal System.Drawing.Rectangle worldExtent ;
		/// <summary>
		/// Location of the center of the pie chart within a world frame of reference
		/// </summary>
		internal System.Drawing.Point originWorldPoint ;
		/// <summary>
		/// Backing fields for StartPosition and Direction. They are saved and loaded through the
		/// XML serialization methods below.
		/// </summary>
		PolarAxisPositionType propAxisStartLocation ;
		RotationDirection propRotationDirection ;
		/// <summary>
		/// The maximum allowable radius of the pie chart.  Maximum is defined by the shortest side of the container.  Radius is half that distance.
		/// </summary>
		internal int maxPieRadius ;

		/// <summary>
		/// Defines the location of the first pie.
		/// Editable.
		/// </summary>
		[Description("Defines the starting position of the first pie slice.")][Browsable(true)][NotifyParentProperty(true)]
		[DefaultValue(PolarAxisPositionType.Right)]
		public PolarAxisPositionType StartPosition
		{
			set
			{
				this.propAxisStartLocation = value ;
				FireRecalcLayoutEvent() ;
			}
			get
			{
				return this.propAxisStartLocation ;
			}
		}
		/// <summary>
		/// Defines the direction the pie slices will drawn.
		/// Clockwise or Counter clockwise.
		/// Editable
		/// </summary>
		[Description("Defines which direction the the pie slices will display around the pie.")][Browsable(true)][NotifyParentProperty(true)]
		[DefaultValue(RotationDirection.Clockwise)]
		public RotationDirection Direction
		{
			set
			{
				this.propRotationDirection = value ;
				FireRecalcLayoutEvent() ;
			}
			get
			{
				return this.propRotationDirection ;
			}
		}

		
		/// <summary>
		/// Defines the mask to be used for formatting the axis label items.
		/// Editable.
		/// </summary>
		[Description("Defines the mask for formatting axis labels and marker labels.")][NotifyParentProperty(true)]
		[DefaultValue("#0.##")]
		public override string LabelFormatMask
		{
			set
			{
				base.LabelFormatMask = value ;
				FireRecalcLayoutEvent() ;
			}
			get
			{
				return base.LabelFormatMask ;
			}
		}

		#region overload methods
		/// <summary>
		/// Returns the type of SeriesComponent being represented by this axis.
		/// For example the SeriesComponent's that a Y axis uses are SeriesType.X
		/// </summary>
		/// <returns>SeriesComponent</returns>
		public override SeriesData.SeriesComponent GetSeriesComponentType()
		{
			return SolvoTro.IxsaVex.SeriesData.SeriesComponent.Y ;
		}
		/// <summary>
		/// Returns the first slice's start angle in degrees. System.Drawing measures angles
		/// clockwise from the positive X axis. Right, or any value not listed, gives 0. Bottom
		/// gives 90, Left 180 and Top 270.
		/// </summary>
		internal float GetStartAngle()
		{
			float startAngle = 0.0f ;
			// Start
			switch (this.propAxisStartLocation)
			{
				case SolvoTro.IxsaVex.Charting.PolarAxisPositionType.Bottom :
					startAngle = 90.0f ;
					break ;

				case SolvoTro.IxsaVex.Charting.PolarAxisPositionType.Left :
					startAngle = 180.0f ;
					break ;
				case SolvoTro.IxsaVex.Charting.PolarAxisPositionType.Top :
					startAngle = 270.0f ;
					break ;
			}

			return startAngle ;
		}
		/// <summary>
		/// The pie axis adds no grid or axis visuals to either list.
		/// </summary>
		public override void GenerateDrawingObjects(System.Collections.ArrayList visualGridObjList,System.Collections.ArrayList visualAxisList,System.Collections.Hashtable axisMap)
		{
		}
		public override AxisTypes GetAxisType()
		{
			return AxisTypes.Pie ;
		}
		internal System.Drawing.Rectangle GetWorldExtent()
		{
			return this.worldExtent ;
		}
		internal PointF GetCenterPoint()
		{
			return this.originWorldPoint ;
		}
		internal Rectangle GetMaxPieRect()
		{
			// Square bounding box of the largest pie, centred on the origin. For example, origin
			// (100,80) and radius 50 give (50,30,100,100).
			Rectangle retVal = new Rectangle(originWorldPoint.X-maxPieRadius,originWorldPoint.Y-maxPieRadius,maxPieRadius*2,maxPieRadius*2) ;
			return retVal ;
		}
		internal int GetMaxPieRadius()
		{
			return this.maxPieRadius ;

		}
		#endregion

		#region overrided methods
		/// <summary>
		/// Reconciles the axis's value range to the data the axis represents
		/// </summary>
		/// <param name="seriesDrawingList">List of SeriesDrawing's</param>
		/// <param name="chartTypeHelper">The chart this axis belongs to</param>
		/// <param name="startDataPoint">data point start range</param>
		/// <param name="endDataPoint">data point end range</param>
		public override void ReconcileAxisToData(SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper,int startDataPoint, int endDataPoint)
		{
		}
		/// <summary>
		/// Permits the axis to prepare the coordinate (world) system appropriately
		/// </summary>
		/// <param name="rect">System rectangle</param>
		public override void PrepareAxisCoordinateSystem(System.Drawing.Rectangle rect)
		{
			// Any exception is swallowed, so the layout fields keep whatever values they had
			// before the call.
			try
			{
				SetWorldExtents(rect) ;
			}
			catch (System.Exception )
			{
			}
		}
		#endregion
		/// <summary>
		/// Called byPrepareAxisCoordinateSystem 
		/// </summary>
		/// <param name="rect"></param>
		public virtual void SetWorldExtents(System.Drawing.Rectangle rect)
		{
			// Integer division, so an odd width rounds the half down. For example, X 0 and width
			// 101 give a centre X of 50.
			this.originWorldPoint.X = rect.X + rect.Width / 2 ;
			this.originWorldPoint.Y = rect.Y + rect.Height / 2 ;

			// The pie must fit the shorter side. For example, a 300x200 rectangle gives wh 200 and
			// a radius of 100.
			int wh = System.Math.Min(rect.Width, rect.Height) ;
			this.maxPieRadius = wh / 2 ;
			this.worldExtent.X = this.originWorldPoint.X - this.maxPieRadius ;
			this.worldExtent.Y = this.originWorldPoint.Y - this.maxPieRadius ;
			this.worldExtent.Width  = wh ;
			this.worldExtent.Height = wh ;

		}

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
				// Base properties are written first. SerializeFromElement reads the base
				// properties first too, so the two orders must stay the same.
				base.SerializeToElement(writer, flags);

				writer.WriteElementString("startPosition", this.StartPosition.ToString()) ;
				writer.WriteElementString("direction", this.Direction.ToString()) ;
				writer.WriteElementString("labelFormatMask", this.LabelFormatMask) ;	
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

				// ReadElementString expects the elements in the order they were written. Enum
				// names are parsed case-insensitively. If any read fails, the rest are skipped,
				// and the properties set so far keep their new values.
				this.StartPosition = (PolarAxisPositionType)Enum.Parse(typeof(PolarAxisPositionType), reader.ReadElementString("startPosition"), true);
				this.Direction = (RotationDirection)Enum.Parse(typeof(RotationDirection), reader.ReadElementString("direction"), true);
				this.LabelFormatMask  = reader.ReadElementString("labelFormatMask");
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
			return "AxisPie";
		}
	}
}
