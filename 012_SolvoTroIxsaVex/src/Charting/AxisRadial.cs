namespace SolvoTro.IxsaVex.Charting
{
	using System;
	using System.Collections;
	using System.ComponentModel ;
	using System.Drawing;
	using System.Drawing.Design;
	using System.Security.Permissions;
	using System.Xml;


	/// <summary>
	/// AxisRadial defines the radial for controlling the radial display of the pie chart.
	/// </summary>
	[TypeConverter(typeof (AxisConverter))]
	[Description("Expand to see Axis properties")]
	[Browsable(true)]
	public class AxisRadial : AxisBase
	{
		/// <summary>
		/// Backing fields for the editable properties. Only some of the setters raise the recalc
		/// layout event.
		/// </summary>
		PolarAxisPositionType propAxisPosition ;
		AxisScaleType propAxisScale ;
		double propUserMinValue ;
		double propUserMaxValue ;
		double propMajorTickInterval ;
		int propMinorTicks ;
		TickDrawStyle propTickDrawStyle ;
		TickMode propTickMode ;
		int propTickSize ;
		float propIntervalSpan ;
		/// <summary>
		/// The starting value on the axis based on the calculated minAxisValueCalculated.
		/// </summary>
		internal double minAxisValueCalculated ;
		/// <summary>
		/// The ending value on the axis based on the calculated maxAxisValueCalculated.
		/// </summary>
		internal double maxAxisValueCalculated ;
		/// <summary>
		/// Reconciled with the chart being represented.  maximum number of data points for the chart.
		/// </summary>
		internal int totalDataPoints ;
		/// <summary>
		/// Pixel limits of the axis along X for Left and Right, or along Y for Top and Bottom.
		/// SetWorldExtents always makes min less than or equal to max.
		/// </summary>
		internal float minWorldExtent ;
		internal float maxWorldExtent ;
		/// <summary>
		/// Pixels per data unit, set in PrepareAxisCoordinateSystem.
		/// </summary>
		internal float transformRatio ;
		/// <summary>
		/// Location of the center of the radial chart within a world frame of reference
		/// </summary>
		internal System.Drawing.PointF originWorldPoint ;
		/// <summary>
		/// The gap between the ticks for the minimum value and the axis.
		/// </summary>
		float hitTestOffset ;
		/// <summary>
		/// The actual min value the axis is using, based on the AxisScaleType.
		/// </summary>
		internal double activeMinValue ;
		/// <summary>
		/// The actual max value the axis is using, baded on the AxisScaleType.
		/// </summary>
		internal double activeMaxValue ;
	

		/// <summary>
		/// Defines the starting location of the axis.
		/// Editable.
		/// </summary>
		[Description("Defines the ending position of the radial axis on the angular axis.")]
		[Browsable(true)]
		[NotifyParentProperty(true)]
		[DefaultValue(PolarAxisPositionType.Right)]
		public PolarAxisPositionType AxisPosition
		{
			set
			{
				this.propAxisPosition = value ;
				// A position change only updates the label alignment. The extents are rebuilt at
				// the next PrepareAxisCoordinateSystem.
				this.AxisPositionChanged() ;

			}
			get
			{
				return this.propAxisPosition ;
			}
		}
		/// <summary>
		/// Defines the scale mode of the axis.
		/// User defined.  Uses user defined minimum and maximum values
		/// Automatic best fit.  Uses the min and max found on the series
		/// Zero origin.  Uses zero and the maximum value on the series
		/// Editable.
		/// </summary>
		[Description("Determines where/how the axis obtains the value range for the axis.")][NotifyParentProperty(true)][Browsable(true)]
		[DefaultValue(AxisScaleType.ZeroOrigin)]
		public AxisScaleType AxisScale
		{
			set
			{
				this.propAxisScale = value ;
				FireRecalcLayoutEvent() ;
			}
			get
			{
				return this.propAxisScale ;
			}
		}
		/// <summary>
		/// Defines the minimum value to be displayed on the axis (used in scalemode = AxisScaleType.UserDefined only)
		/// Editable.
		/// </summary>
		[Description("User defined minimum axis value.")][NotifyParentProperty(true)][Browsable(true)][DefaultValue(0d)]
		public double MinAxisValueUser
		{
			set
			{
				// This setter raises no layout event, so the value is used at the next layout
				// pass. The same holds for MaxAxisValueUser.
				this.propUserMinValue = value ;
			}
			get
			{
				return this.propUserMinValue ;
			}
		}
		/// <summary>
		/// Defines the maximum value to be displayed on the axis (used in scalemode = AxisScaleType.UserDefined only)
		/// Editable.
		/// </summary>
		[Description("User defined maximum axis value.")][NotifyParentProperty(true)][Browsable(true)][DefaultValue(0d)]
		public double MaxAxisValueUser
		{
			set
			{
				this.propUserMaxValue = value ;
			}
			get
			{
				return this.propUserMaxValue ;
			}
		}
		/// <summary>
		/// Defines the interval between each of the major tick marks.
		/// Interval is a radial value (not a degree).
		/// Editable.
		/// </summary>
		
		[Description("Defines the interval between major tick marks.")][NotifyParentProperty(true)][Browsable(true)][DefaultValue(30d)]
		public double MajorTickInterval
		{
			set
			{
				this.propMajorTickInterval = value ;
				FireRecalcLayoutEvent() ;
			}
			get
			{
				return this.propMajorTickInterval ;
			}
		}
		/// <summary>
		/// Defines the number of minor ticks to be displayed between each of the major tick marks.
		/// </summary>
		[Description("Defines the number of minor ticks to display between each major tick.")][NotifyParentProperty(true)][Browsable(true)][DefaultValue(0)]
		public int MinorTicks
		{
			set
			{
				this.propMinorTicks = value ;
				FireRecalcLayoutEvent() ;
			}
			get
			{
				return this.propMinorTicks ;
			}
		}
		/// <summary>
		/// TickDrawStyle defines how each of the ticks are displayed.
		/// Ticks can either be displayed through or off axis
		/// </summary>
		[Description("Determines how the tick marks draw when turned on.")][NotifyParentProperty(true)][Browsable(true)]
		[DefaultValue(TickDrawStyle.ThroughAxis)]
		public TickDrawStyle TickDrawStyle
		{
			set
			{
				this.propTickDrawStyle = value ;
				FireRecalcLayoutEvent() ;
			}
			get
			{
				return this.propTickDrawStyle ;
			}
		}
		/// <summary>
		/// TickMode defines if the ticks are turned off or on the Axis.  
		/// </summary>
		[Description("Turns tick marks on and off.")][NotifyParentProperty(true)][Browsable(true)]
		[DefaultValue(TickMode.OnStartAtMinValue)]
		public TickMode TickMode
		{
			set
			{
				this.propTickMode = value ;
				FireRecalcLayoutEvent() ;
			}
			get
			{
				return this.propTickMode ;
			}
		}
		/// <summary>
		/// Defines the size of the tick marks for the axis in pixels
		/// </summary>
		[Description("Defines the size of the tick marks.")][NotifyParentProperty(true)][Browsable(true)][DefaultValue(4)]
		public int TickSize
		{
			set
			{
				this.propTickSize = value ;
				FireRecalcLayoutEvent() ;
			}
			get
			{
				return this.propTickSize;
			}
		}
		/// <summary>
		/// The distance between major ticks in world coordinates.  Read only.
		/// </summary>
		
		[Browsable(false)][DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public float IntervalSpan
		{
			// The value is ignored. The span is always derived by CalculateIntervalSpan.
			set
			{
			}
			get
			{
				return this.propIntervalSpan ;
			}

		}

		/// <summary>
		/// Returns the type of SeriesComponent being represented by this axis.
		/// For example the SeriesComponent's that a Y axis uses are SeriesType.X
		/// </summary>
		/// <returns>SeriesComponent</returns>
		public override SeriesData.SeriesComponent GetSeriesComponentType()
		{
			return SolvoTro.IxsaVex.SeriesData.SeriesComponent.Radius ;
		}

		public override float TransformPoint(double val)
		{
			// Returns the distance in pixels from the centre. For example, activeMinValue 0 and
			// transformRatio 2 map the value 25 to 50.
			return (float)((val - this.activeMinValue) * this.transformRatio) ;
		}
		public PointF TransformToPoint(double val)
		{
			PointF pnt = new PointF() ;
			
			float distance = (float)((val - this.activeMinValue) * this.transformRatio) ;
			// Screen Y grows downward, so Top subtracts the distance and Bottom adds it. A
			// position not listed leaves the point at (0,0).
			switch (this.propAxisPosition)
			{
				case SolvoTro.IxsaVex.Charting.PolarAxisPositionType.Right :
					pnt.X = this.originWorldPoint.X + distance ;
					pnt.Y = this.originWorldPoint.Y ;
					break ;
				case SolvoTro.IxsaVex.Charting.PolarAxisPositionType.Top :
					pnt.X = this.originWorldPoint.X ;
					pnt.Y = this.originWorldPoint.Y - distance  ;
					break ;
				case SolvoTro.IxsaVex.Charting.PolarAxisPositionType.Left :
					pnt.X = this.originWorldPoint.X - distance ;
					pnt.Y = this.originWorldPoint.Y  ;
					break ;
				case SolvoTro.IxsaVex.Charting.PolarAxisPositionType.Bottom :
					pnt.X = this.originWorldPoint.X ;
					pnt.Y = this.originWorldPoint.Y + distance ;
					break ;
			}

			return pnt ;
		}
		public override double TransformToValue(Point point)
		{

			// Y is flipped to point upward. Only the straight-line distance is used, so the result
			// does not depend on the angle.
			float x = point.X - this.originWorldPoint.X ;
			float y = this.originWorldPoint.Y - point.Y ;
			float distance = (float)System.Math.Sqrt( System.Math.Pow((double)x,2.0) + System.Math.Pow((double)y,2.0)) ;
			// For example, a point 30 right of and 40 above the centre is 50 px away. With ratio 2
			// and min 0, that gives the value 25.
			double retVal = this.activeMinValue + distance / this.transformRatio ;

			return retVal ;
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
				System.Drawing.PointF axisStart = new PointF(originWorldPoint.X,originWorldPoint.Y) ;
				System.Drawing.PointF axisEnd = new PointF(originWorldPoint.X,originWorldPoint.Y) ;

				// Created added grid drawing object
				GridRadial grid = new GridRadial(this, this.originWorldPoint) ;
				// The grid goes at the front of the list, ahead of any grid objects added earlier.
				visualGridObjList.Insert(0, grid) ;

				switch (this.AxisPosition)
				{
						// Going up
					case PolarAxisPositionType.Top:
						// Top ends at minWorldExtent because it is the smallest, topmost Y. Left
						// ends at the leftmost X in the same way.
						axisEnd.Y = this.minWorldExtent ;
						break;
					case PolarAxisPositionType.Bottom:
						axisEnd.Y = this.maxWorldExtent ;
						break;
					case PolarAxisPositionType.Left:
						axisEnd.X = this.minWorldExtent ;
						break;
					case PolarAxisPositionType.Right:
						axisEnd.X = this.maxWorldExtent ;
						break;
				}
				RectangleF titleBarRect = new RectangleF(System.Math.Min(axisStart.X, axisEnd.X), System.Math.Min(axisStart.Y, axisEnd.Y) - this.GetHitTestOffset() ,System.Math.Abs(axisEnd.X - axisStart.X) , System.Math.Abs(axisEnd.Y - axisStart.Y) + 2 * this.GetHitTestOffset()) ;
				AxisVisual2DRadial axisVisual = new AxisVisual2DRadial(this, axisStart,axisEnd, titleBarRect);
				visualAxisList.Add(axisVisual);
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
			return AxisTypes.Radius ;
		}
		public float GetMaxWorldExtent()
		{
			return this.maxWorldExtent ;
		}
		public float GetMinWorldExtent()
		{
			return this.minWorldExtent ;
		}
		public double  GetActiveMinValue()
		{
			return this.activeMinValue ;
		}
		public double GetActiveMaxValue()
		{
			return this.activeMaxValue ;
		}


		/// <summary>
		/// Reconciles the axis's value range to the data the axis represents
		/// </summary>
		/// <param name="seriesDrawingList">List of SeriesDrawing's</param>
		/// <param name="chartTypeHelper">The chart this axis belongs to</param>
		/// <param name="startDataPoint">data point start range</param>
		/// <param name="endDataPoint">data point end range</param>
		public override void ReconcileAxisToData(SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper,int startDataPoint, int endDataPoint)
		{
			try
			{
				// Reset first, so an exception from GetAxisData leaves zeros rather than the
				// previous range.
				minAxisValueCalculated = 0 ;
				maxAxisValueCalculated = 0 ;
				totalDataPoints = 0;
				double minAxis, maxAxis ;
				int totPoints ;

				chartTypeHelper.GetAxisData(this, seriesDrawingList, startDataPoint, endDataPoint, out minAxis, out maxAxis, out totPoints) ;

				totalDataPoints = totPoints ;
				maxAxisValueCalculated = maxAxis ;
				minAxisValueCalculated = minAxis ;

				// With no data points, the point count and the maximum default to 10. This gives
				// the axis a usable range when the chart is empty.
				if (totPoints == 0)
				{
					totalDataPoints = 10 ;
					maxAxisValueCalculated = 10 ;
				}
			}
			catch (System.Exception)
			{
			}
		}
		/// <summary>
		/// Permits the axis to prepare the coordinate (world) system appropriately
		/// </summary>
		/// <param name="rect">System rectangle</param>
		public override void PrepareAxisCoordinateSystem(System.Drawing.Rectangle rect)
		{
			try
			{
				// The extents must be set before transformRatio is computed from them below.
				SetWorldExtents(rect) ;
				

				// determine the active min and max values, based on AxisScaleType
				switch (this.AxisScale)
				{
					// ZeroOrigin pins a positive minimum to 0 but keeps a negative one. For
					// example, data from 5 to 40 gives 0..40, and data from -5 to 40 stays -5..40.
					case SolvoTro.IxsaVex.Charting.AxisScaleType.ZeroOrigin :
						activeMaxValue = this.maxAxisValueCalculated ;
						if (this.minAxisValueCalculated > 0.0d)
						{
							activeMinValue = 0.0d ;
						}
						else 
						{
							activeMinValue = this.minAxisValueCalculated ;
						}
						break ;

					case SolvoTro.IxsaVex.Charting.AxisScaleType.UserDefined :
						// The user range is used only when max is strictly greater than min.
						// Otherwise the data range applies, including when both are left at the
						// default 0.
						if (this.propUserMaxValue > this.propUserMinValue)
						{
							activeMaxValue = this.propUserMaxValue ;
							activeMinValue = this.propUserMinValue ;
						}
						else
						{
							this.activeMaxValue = this.maxAxisValueCalculated ;
							this.activeMinValue = this.minAxisValueCalculated ;
						}
						break ;
					case SolvoTro.IxsaVex.Charting.AxisScaleType.BestFit :
						activeMaxValue = maxAxisValueCalculated ;
						activeMinValue = minAxisValueCalculated ;
						break ;
				}


				// Example: extents 200 and 300 with an active range of 0..50 give 100/50, which is
				// 2 pixels per unit.
				// An empty value range is widened to one data unit so the ratio stays finite.
				if (activeMaxValue == activeMinValue)
				{
					activeMaxValue = activeMinValue + 1.0d ;
				}
				transformRatio = (this.maxWorldExtent - this.minWorldExtent) / (float)(activeMaxValue - activeMinValue) ;
				
				// This must run after transformRatio is set, because the span is measured through
				// TransformToPoint.
				CalculateIntervalSpan() ;
			}
			catch (System.Exception )
			{
			}
		}
		/// <summary>
		/// Called byPrepareAxisCoordinateSystem 
		/// </summary>
		/// <param name="rect"></param>
		public virtual void SetWorldExtents(System.Drawing.Rectangle rect)
		{
			this.originWorldPoint.X = (float)(rect.X + rect.Width/2) ;
			this.originWorldPoint.Y = (float)(rect.Y + rect.Height/2) ;

			// Radius is half the shorter side. For example, 300x200 gives 100.
			int rad = System.Math.Min(rect.Width, rect.Height) / 2 ;

			switch (this.propAxisPosition)
			{
				case PolarAxisPositionType.Left :
					this.maxWorldExtent = this.originWorldPoint.X ;
					this.minWorldExtent = this.originWorldPoint.X - rad ;
					break ;
				case PolarAxisPositionType.Right:
					this.minWorldExtent = this.originWorldPoint.X ;
					this.maxWorldExtent = this.originWorldPoint.X + rad ;
					break ;
					// Going up
				case PolarAxisPositionType.Top:
					this.maxWorldExtent = this.originWorldPoint.Y ;
					this.minWorldExtent = this.originWorldPoint.Y - rad ;
					break ;
				case PolarAxisPositionType.Bottom:
					this.minWorldExtent = this.originWorldPoint.Y ;
					this.maxWorldExtent = this.originWorldPoint.Y + rad ;
					break ;
			}
		}
		public virtual float GetHitTestOffset()
		{
			return this.hitTestOffset ;
		}
		/// <summary>
		/// The tickspan is the distance along the axis where this tick will display.
		/// This is based on the world coordinates
		/// If the axis is the Y axis, them the tickspan would be the distance from the bottom  of the axis to where the tick would be displayed.
		/// The tick span is the span between each of the ticks marks.
		/// </summary>
		/// <returns>float display length</returns>
		public virtual float GetTickIntervalSpan()
		{
			return this.propIntervalSpan ;
		}
		public virtual void CalculateIntervalSpan()
		{

			propIntervalSpan = 0.0f  ;
			PointF pStart, pEnd ;
			// An interval of 0 falls back to the pixel length of one data unit.
			if (0 == this.propMajorTickInterval)
			{
				pStart = this.TransformToPoint(1.0) ;
				pEnd = this.TransformToPoint(0.0) ;

				if (IsAxisHorizontal() == true)
				{
					propIntervalSpan = System.Math.Abs(pStart.X-pEnd.X)  ;
				}
				else
				{
					propIntervalSpan= System.Math.Abs(pStart.Y-pEnd.Y)  ;
				}
			
				return ;
			}
			// The mapping is linear, so this equals interval times ratio. For example, interval 30
			// and ratio 2 give 60 px.
			pStart = this.TransformToPoint(this.propMajorTickInterval) ;
			pEnd = this.TransformToPoint(0.0) ;

			if (IsAxisHorizontal() == true)
			{
				propIntervalSpan = System.Math.Abs(pStart.X-pEnd.X)  ;
			}
			else
			{
				propIntervalSpan= System.Math.Abs(pStart.Y-pEnd.Y)  ;
			}
			return ;

		}

		/// <summary>
		/// Left and Right lie along X and count as horizontal. Top and Bottom lie along Y.
		/// </summary>
		public virtual bool IsAxisHorizontal()
		{
			bool isHorizontal = true ;
			if (propAxisPosition == PolarAxisPositionType.Top || propAxisPosition == PolarAxisPositionType.Bottom)
			{
				isHorizontal = false ;
			}
		
			return isHorizontal ;
		}
		public virtual void AxisPositionChanged()
		{
			// Vertical axis positions put labels beside the axis. Horizontal positions put them
			// below it.
			switch (this.AxisPosition)
			{
					// Going up
				case SolvoTro.IxsaVex.Charting.PolarAxisPositionType.Top :
				case SolvoTro.IxsaVex.Charting.PolarAxisPositionType.Bottom :
					this.LabelProperties.HorizontalAlignment  = StringAlignment.Near ;
					this.LabelProperties.VerticalAlignment =	StringAlignment.Center ;
					break ;
				case SolvoTro.IxsaVex.Charting.PolarAxisPositionType.Left :
				case SolvoTro.IxsaVex.Charting.PolarAxisPositionType.Right:
					this.LabelProperties.HorizontalAlignment  = StringAlignment.Center ;
					this.LabelProperties.VerticalAlignment =	StringAlignment.Near ;
					break ;
			}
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
				base.SerializeToElement(writer, flags);

				// Element order must match the reads in SerializeFromElement.
				writer.WriteElementString("axisPosition", this.AxisPosition.ToString()) ;
				writer.WriteElementString("axisScale", this.AxisScale.ToString()) ;
				writer.WriteElementString("minAxisValueUser", this.MinAxisValueUser.ToString(System.Globalization.CultureInfo.InvariantCulture)) ;
				writer.WriteElementString("maxAxisValueUser", this.MaxAxisValueUser.ToString(System.Globalization.CultureInfo.InvariantCulture)) ;
				writer.WriteElementString("majorTickInterval", this.MajorTickInterval.ToString(System.Globalization.CultureInfo.InvariantCulture)) ;
				writer.WriteElementString("minorTicks", this.MinorTicks.ToString()) ;

				writer.WriteElementString("tickDrawStyle", this.TickDrawStyle.ToString()) ;
				writer.WriteElementString("tickMode", this.TickMode.ToString()) ;
				writer.WriteElementString("tickSize", this.TickSize.ToString()) ;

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

				this.AxisPosition = (PolarAxisPositionType)Enum.Parse(typeof(PolarAxisPositionType), reader.ReadElementString("axisPosition"), true);
				this.AxisScale = (AxisScaleType)Enum.Parse(typeof(AxisScaleType), reader.ReadElementString("axisScale"), true);
				this.MinAxisValueUser = ReadNumber(reader.ReadElementString("minAxisValueUser"));
				this.MaxAxisValueUser = ReadNumber(reader.ReadElementString("maxAxisValueUser"));
				this.MajorTickInterval = ReadNumber(reader.ReadElementString("majorTickInterval"));
				this.MinorTicks = Convert.ToInt32(reader.ReadElementString("minorTicks"));

				this.TickDrawStyle = (TickDrawStyle)Enum.Parse(typeof(TickDrawStyle), reader.ReadElementString("tickDrawStyle"), true);
				this.TickMode = (TickMode)Enum.Parse(typeof(TickMode), reader.ReadElementString("tickMode"), true);
				this.TickSize = 	Convert.ToInt32(reader.ReadElementString("tickSize"));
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
			return "AxisRadial";
		}

	}
}
