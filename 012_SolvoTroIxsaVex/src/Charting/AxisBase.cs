using System;
using System.Xml;
using System.Drawing;
using System.ComponentModel;
using System.Collections;
using System.Web.UI;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The AxisBase class provides properties specifc to an Axis that are common
	/// to all axes.
	/// </summary>
	/// 
	[Browsable(true), 
		TypeConverterAttribute(typeof(AxisConverter)),
		DescriptionAttribute("Expand to see Axis properties")]
	public class AxisBase : PropertyObject
    {
		#region Properties

		/// <summary>
		/// Determines whether Grid Lines are turned on for the axis.
		/// </summary>
		/// 
		[Description("Determines whether Grid Lines are turned on for the axis.")]
		[NotifyParentProperty(true)]
		[DefaultValue(false)]
		public virtual bool GridLinesOn
		{
			get 
			{ 
				return propGridLinesOn;		
			}
			set 
			{			
				propGridLinesOn = value;
				// Grid lines change only what is painted, so a repaint is requested without a
				// layout pass.
				FireChangedEvent();
			}
		}
		internal bool propGridLinesOn = false;


		/// <summary>
		/// Expand to see the line object properties for painting grind lines.
		/// </summary>
		/// 
		[Description("Expand to see the line object properties for painting grind lines.")]
		[NotifyParentProperty(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
			PersistenceMode(PersistenceMode.InnerProperty),
			ReadOnly(true)]
		public virtual Line GridLineProperties
		{
			get 
			{ 
				return propGridLineProperties;		
			}
		}
		internal Line propGridLineProperties;


		/// <summary>
		/// Defines the numeric mode for the axis.
		/// </summary>
		/// 
		[Description("Defines the numeric mode for the axis.")]
		[NotifyParentProperty(true)]
		public virtual AxisMode AxisMode
		{
			get { return propAxisMode; }
			set
			{
				propAxisMode = value;
				// The axis mode changes how the range and labels are computed, so the layout is
				// rebuilt.
				FireRecalcLayoutEvent();
			}
		}
		internal AxisMode propAxisMode = AxisMode.ValueLinear;


		/// <summary>
		/// Sets and gets the series object for category based labels.
		/// </summary>
		/// 
		[Description("Sets and gets the series object for category based labels.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public SolvoTro.IxsaVex.SeriesData.Series LabelSeries
		{
			get
			{
				return labelSeries;
			}
			set
			{
				// The series is stored only if it carries labels, and a null value clears it.
				// A layout event fires whenever the stored series changes.
				if((null == value) || value.HasComponent(SeriesComponent.Label))
				{
					labelSeries = value;
					FireRecalcLayoutEvent();
				}
			}
		}

		SolvoTro.IxsaVex.SeriesData.Series labelSeries = null;

		/// <summary>
		/// Expand to see properties that affect the way axis labels paint
		/// </summary>
		/// 
		[Description("Expand to see properties that affect the way axis labels paint")]
		[NotifyParentProperty(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
			PersistenceMode(PersistenceMode.InnerProperty),
			ReadOnly(true)]
		public TextPainter LabelProperties
		{
			get 
			{ 
				return labelProperties;		
			}
		}
		private TextPainterAxis labelProperties;



		/// <summary>
		/// Defines the offset of the axis labels from the axis.
		/// </summary>
		/// 
		[Description("Defines the offset of the axis labels from the axis.")]
		[NotifyParentProperty(true)]
		[DefaultValue (5)]
		public int LabelOffset
		{
			get { return labelOffset; }
			set
			{
				labelOffset = value;
				FireRecalcLayoutEvent();
			}
		}
		private int labelOffset=5;


		/// <summary>
		/// Defines the mask for formatting axis labels and marker labels.
		/// </summary>
		/// 
		[Description("Defines the mask for formatting axis labels and marker labels.")]
		[NotifyParentProperty(true)]
		[DefaultValue ("#0.##")]
		public virtual string LabelFormatMask
		{
			get { return labelFormatMask; }
			set
			{
				labelFormatMask = value;
				FireRecalcLayoutEvent();
			}
		}
		private string labelFormatMask = "#0.##";

		/// <summary>
		/// Defines the color of the axis.
		/// </summary>
		/// 
		[Description("Defines the color of the axis.")]
		[NotifyParentProperty(true)]
		public Color Color
		{
			get { return propColor; }
			set
			{
				propColor = value;
				FireChangedEvent();
			}
		}
		private Color propColor = Color.Black;


		/// <summary>
		/// Determines is the Color property should be serialized.
		/// </summary>
		/// 
		public bool ShouldSerializeColor()
		{
			if(Color.Black == propColor)
			{
				return false;
			}
			return true;
		}


		/// <summary>
		/// Resets the Color property to the inital value.
		/// </summary>
		/// 
		public void ResetColor()
		{
			Color = Color.Black;
		}


		/// <summary>
		/// Defines the line width of this axis.
		/// </summary>
		/// 
		[Description("Defines the line width of this axis.")]
		[NotifyParentProperty(true)]
		[DefaultValue (1)]
		public int LineWidth
		{
			get { return penWidth; }
			set
			{
				penWidth = value;
				FireChangedEvent();
			}
		}
		private int penWidth = 1;

		/// <summary>
		/// Is the axis active.
		/// </summary>
		/// 
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsActive
		{
			get { return this.isActive; }
			set {isActive = value;}
		}
		private bool isActive = false;
		#endregion


		/// <summary>
		/// Map containing user supplied label overrides.
		/// </summary>
		///
		internal System.Collections.Hashtable labelOverrideMap = new System.Collections.Hashtable();


		/// <summary>
		/// AxisBase() creates an AxisBase object and instantiates child objects.
		/// </summary>
		/// 
		public AxisBase()
		{
			// Create property objects
			labelProperties = new TextPainterAxis();
			// Changes to the label and grid line children reach this axis through
			// PropertyChangedHandler and are passed on to its parent.
			labelProperties.PropertyChangedEvent +=new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			propGridLineProperties = new Line();
			propGridLineProperties.PropertyChangedEvent +=new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}


		/// <summary>
		/// ~AxisBase() removes the event handlers from the child objects.
		/// </summary>
		///
		~AxisBase()
		{
			// Removing a newly created delegate works because delegates bound to the same method
			// and target compare equal.
			labelProperties.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propGridLineProperties.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}


		/// <summary>
		/// GetSeriesComponentType returns the SeriesComponent associated with this axis.
		/// </summary>
		/// 
		public virtual SeriesComponent GetSeriesComponentType()
		{
			return SeriesComponent.Y;
		}


		/// <summary>
		/// ReconcileAxisToData reconciles the axis to match the series in the drawingList.
		/// </summary>
		/// 
		public virtual void ReconcileAxisToData(SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper, int minDataPoint, int maxDataPoint)
		{
		}


		/// <summary>
		/// GenerateDrawingObjects creates visual representations of to the
		/// grid lines and axis lines for use with the IDrawingObject
		/// paint and hitDetect methodologies.
		/// </summary>
		/// 
		public virtual void GenerateDrawingObjects(ArrayList visualGridObjList, ArrayList visualAxisList, Hashtable axisMap)
		{
		}


		/// <summary>
		/// PrepareAxisCoordinateSystem is responsible for doing preliminary axis
		/// calculations that can be used to speed up coord transformation.
		/// </summary>
		/// 
		public virtual void PrepareAxisCoordinateSystem(Rectangle rect)
		{
		}


		/// <summary>
		/// DoesSeriesBelongToAxis checks a given series to see if it belongs to the
		/// axis.  Note that axes that use the Y component return true for all series
		/// and axes that use X component return false for all series.
		/// </summary>
		/// 
		public virtual bool DoesSeriesBelongToAxis(SeriesDrawing seriesDrawing)
		{
			return true;
		}


		/// <summary>
		/// GetAxisType returns axis type.
		/// </summary>
		/// 
		public virtual AxisTypes GetAxisType()
		{
			return AxisTypes.X;
		}


		/// <summary>
		/// TransformPoint translates a point through this two dimensional coordinate
		/// system.  This is typically used to translate points from data space
		/// into screen space so that they are ready to be drawn.
		/// </summary>
		///
		public virtual float TransformPoint(double point)
		{
			return 0.0f;
		}


		/// <summary>
		/// TransformToValue translates screen coordinates back into data coordinates.
		/// This is typically used to allow data selection with the mouse.
		/// </summary>
		/// 
		public virtual double TransformToValue(Point point)
		{
			return (0.0);
		}


		/// <summary>
		/// GetUserLabel looks at the label override and returns it if found.
		/// </summary>
		///
		public object GetUserLabel(double val)
		{
			// Get label from label override if defined.
			object retVal = null;
			// Keys are exact doubles, so a label is found only for a value that is bit-for-bit
			// equal to the key it was set with.
			if(labelOverrideMap.Contains(val))
			{
				retVal = labelOverrideMap[val];
			}

			return retVal;
		}


		/// <summary>
		/// SetUserLabel maps a value to a user provided string.  If the
		/// axis paints the value at a later time it will paint the string stored here.
		/// </summary>
		/// 
		public void SetUserLabel(double val, Object obj)
		{
			// Removing first lets a second call replace a label, where Hashtable.Add alone would
			// throw on a duplicate key.
			if(labelOverrideMap.Contains(val))
			{
				labelOverrideMap.Remove(val);
			}
			labelOverrideMap.Add(val, obj);
		}


		/// <summary>
		/// GetLabel returns the axis label for a value.  The return method
		/// prefers the following order for determining labels.
		///	1. User provided label
		/// 2. Series based label (if series property is set)
		/// 3. Date type axis (for timeseries data)
		/// 4. Plain vanilla value axis
		/// </summary>
		/// 
		public virtual string GetLabel(double val)
		{
			string str;
			try
			{
				// Get label from label override if defined.
				object obj = GetUserLabel(val);
				if(null != obj)
				{
					str = obj.ToString();
				}
				// otherwise, try to obtain from series table
				else if((null != labelSeries) && (AxisMode.Category == this.AxisMode) && (0 <= val))
				{
					// The value is truncated to a category index, so 2.7 reads the label of point
					// 2. Negative values skip this branch.
					int ival = (int)val;
					str = labelSeries.GetLabel(SeriesComponent.Label, ival);
				}
				// or handle data type formatting
				else if((AxisMode.Date == this.AxisMode))
				{
					DateTime dt;
					try
					{
						// In date mode the axis value is read as DateTime ticks. Ticks outside the
						// valid range fall back to the default DateTime instead of throwing.
						dt = new DateTime((long)val);
					}
					catch(System.Exception)
					{
						dt = new DateTime();
					}

					if(null != labelFormatMask)
					{
						str = dt.ToString(labelFormatMask);
					}
					else
					{
						// default for Date Axis formating.
						str = dt.ToString("M/d/yy hh:mm:ss tt");
					}
				}
				// o.w. handle normal axis labels
				else
				{
					if(IsLabelGapAligned())
					{
						// For gap-aligned labels the shown number is one more than the slot value,
						// so slot 0 reads as "1".
						val++;
					}

					if(null != labelFormatMask)
					{
						// With the default mask "#0.##", 3.14159 formats as "3.14" and 2.0 as "2".
						str = val.ToString(labelFormatMask);
					}
					else
					{
						// default for ValueAxis formating.
						str = val.ToString();
					}
				}
			}
			catch(System.Exception)
			{
				// This should always work
				str = val.ToString();
			}

			return str;
		}


		/// <summary>
		/// IsLabelGapAligned returns true if the labels are gap aligned.
		/// </summary>
		///
		protected virtual bool IsLabelGapAligned()
		{
			return false;
		}


		/// <summary>
		/// PropertyChangedHandler is a callback to handle property events from underlying components
		/// </summary>
		///
		protected void PropertyChangedHandler(Object sender, PropertyEventArgs e)
		{
			// Recalc text buffers and redraw
			TextPainterPropsChanged();

			// Fowrard event up the hierarchy
			FirePropertyChangedEvent(e);		
		}


		/// <summary>
		/// TextPainterPropsChanged is a virtual method used as a callback when
		/// text painter properties change.
		/// </summary>
		///
		public virtual void TextPainterPropsChanged()
		{
		}

		#region Serialize/Deserialize Methods

		/// <summary>
		/// SerializeToElement serializes axis information to an XML stream
		/// </summary>
		///
		protected override void SerializeToElement(
			XmlTextWriter writer, 
			TemplateFlags flags)
		{
			// Element order here must match SerializeFromElement exactly, because the reader
			// consumes elements in sequence.
			try
			{
				writer.WriteElementString("gridLinesOn", GridLinesOn.ToString());
				writer.WriteElementString("axisMode", AxisMode.ToString());
				writer.WriteElementString("labelOffset", LabelOffset.ToString());
				writer.WriteElementString("labelFormatMask", LabelFormatMask);
				writer.WriteElementString("color", Color.ToArgb().ToString());
				writer.WriteElementString("lineWidth", LineWidth.ToString());

				GridLineProperties.SerializeToTemplate(writer, flags, "gridLineProperties");
				LabelProperties.SerializeToTemplate(writer, flags, "labelProperties");
			}
			catch(System.Exception)
			{
				throw;
			}
		}


		/// <summary>
		/// SerializeFromElement serializes axis information from an XML stream
		/// </summary>
		///
		protected override void SerializeFromElement(
			XmlTextReader reader, 
			TemplateFlags flags)
		{
			// A failure partway through leaves the earlier properties applied and the later ones
			// unchanged, since each setter runs as soon as its value is read.
			try
			{
				GridLinesOn = System.Convert.ToBoolean(reader.ReadElementString("gridLinesOn"));
				AxisMode = (AxisMode)Enum.Parse(typeof(AxisMode), reader.ReadElementString("axisMode"), true);
				LabelOffset = System.Convert.ToInt32(reader.ReadElementString("labelOffset"));
				LabelFormatMask = reader.ReadElementString("labelFormatMask");
				// The color is stored as a single ARGB integer, which keeps alpha as well as the
				// RGB values.
				Color = Color.FromArgb(System.Convert.ToInt32(reader.ReadElementString("color")));
				LineWidth = System.Convert.ToInt32(reader.ReadElementString("lineWidth"));

				GridLineProperties.SerializeFromTemplate(reader, flags, "gridLineProperties");
				LabelProperties.SerializeFromTemplate(reader, flags, "labelProperties");
			}
			catch(System.Exception)
			{
			}
		}
		#endregion
    }
}
