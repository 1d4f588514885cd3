/*
 * Keeps the layout and text settings for a chart legend and draws its entries. ReconcileLegend
 * rebuilds the entry list: it creates an empty list and stores the chart type's default marker
 * type. It then lets the chart type helper add entries through AddLegendObject, sizes them and
 * raises a change for the legend's rectangle. Paint sizes the entries again, clips to the legend's
 * bounds, moves the origin to the legend's location and has each entry paint itself relative to
 * that origin. The layout setters raise a change event only when the value differs, while the
 * margin setters raise one on every assignment; the XML methods handle the settings as elements in
 * one fixed order.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Collections;
using System.Drawing.Drawing2D;
using System.Xml;
using System.Web.UI;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for Legend.
	/// </summary>
	[CLSCompliant(true), BrowsableAttribute(true), DescriptionAttribute("Expand to see the Legend Options"), TypeConverterAttribute(typeof(LegendConverter))]
	public partial class Legend : VisualChartObject
	{
		/// <summary>
		/// TextFormat has no setter, so callers change text settings on the returned painter
		/// itself, and designers persist the painter's content as a nested element.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content), PersistenceMode(PersistenceMode.InnerProperty), ReadOnly(true), CategoryAttribute("TextFormat"), DescriptionAttribute("Expand to see properties that control the display of text in the legend."), BrowsableAttribute(true), NotifyParentPropertyAttribute(true)]
		public TextPainter TextFormat
		{
			get{return textPainter;}
		}

		/// <summary>
		/// One box size is shared by every entry: LegendObject uses it for the filled box and the
		/// icon area, and to cap how far left-aligned boxes push the text.
		/// </summary>
		Size boxSize;
		[CategoryAttribute("Legend"), Browsable(true), NotifyParentPropertyAttribute(true), RefreshPropertiesAttribute(RefreshProperties.Repaint), Description("Defines the size of the box for all legend items..")]
		public Size BoxSize
		{
			get{ return boxSize;}
			set{
				if(boxSize != value)
				{
					boxSize = value;
					this.FireChangedEvent(this.Rectangle);
				}
			}
		}

		private Size legendObjectSize;

		LegendBoxMode boxMode;
        [BrowsableAttribute(true), CategoryAttribute("Legend"), DefaultValue(LegendBoxMode.IconsOn), DescriptionAttribute("Determines whether or not to display the box/icon with the legend item text."), NotifyParentPropertyAttribute(true)]
		public LegendBoxMode BoxMode
		{
			get{return this.boxMode;}
			set{
				if(boxMode != value)
				{
					boxMode = value;
					FireChangedEvent(this.Rectangle);
				}
			}
		}

		LegendBoxAlignment boxAlignment;
		[BrowsableAttribute(true), CategoryAttribute("Legend"), NotifyParentPropertyAttribute(true), RefreshPropertiesAttribute(RefreshProperties.Repaint), DescriptionAttribute("Determins the position of the box relative to the legend item text.")]
		public LegendBoxAlignment BoxAlignment
		{
			get{ return boxAlignment;}
			// AlignBoxes runs before the change event is raised, so whatever it updates is already
			// in place when listeners react.
			set{
				if(boxAlignment != value)
				{
					this.boxAlignment = value;
					AlignBoxes();
					this.FireChangedEvent(this.Rectangle);
				}
			}
		}

		int numColumns;
		[BrowsableAttribute(true), CategoryAttribute("NumberOfColumns"), RefreshPropertiesAttribute(RefreshProperties.Repaint), NotifyParentPropertyAttribute(true), DescriptionAttribute("Defines the number of columns in the legend.")]
		public int NumberOfColumns
		{
			get{ return this.numColumns;}
			set{ 
				// Zero or negative counts are ignored without error: setting 0 keeps the previous
				// count, and the same holds for a value read from a template.
				if(numColumns != value && value > 0)
				{
					numColumns = value;
					FireChangedEvent(this.Rectangle);
				}
			}
		}

		bool displayHorizontal;
		[BrowsableAttribute(true), CategoryAttribute("Legend"), NotifyParentPropertyAttribute(true), RefreshPropertiesAttribute(RefreshProperties.All), Description("Set this property to true to display all of the legend items horizontally in one row.")]
		public bool DisplayHorizontal
		{
			get{ return this.displayHorizontal;}
			set{
				if(displayHorizontal != value)
				{
					displayHorizontal = value;
					FireChangedEvent(this.Rectangle);
				}
			}
		}

		/// <summary>
		/// The four margin setters store the value and raise a change event on every assignment,
		/// even an unchanged one, and pass no rectangle, unlike the other layout setters.
		/// </summary>
		internal int propMarginLeft = 5;
		[BrowsableAttribute(true), CategoryAttribute("Legend"), NotifyParentPropertyAttribute(true), DefaultValue(5), DescriptionAttribute("Defines the left margin within the legend object's drawing area.")]
		public int MarginLeft
		{
			get{ return this.propMarginLeft;}
			set{ this.propMarginLeft = value; FireChangedEvent();}
		}

		internal int propMarginRight = 5;
		[BrowsableAttribute(true), CategoryAttribute("Legend"), NotifyParentPropertyAttribute(true), DefaultValue(5), DescriptionAttribute("Defines the right margin within the legend object's drawing area.")]
		public int MarginRight
		{
			get{ return this.propMarginRight;}
			set{ this.propMarginRight = value; FireChangedEvent();}
		}

		internal int propMarginTop = 5;
		[BrowsableAttribute(true), CategoryAttribute("Legend"), NotifyParentPropertyAttribute(true), DefaultValue(5), DescriptionAttribute("Defines the top margin within the legend object's drawing area.")]
		public int MarginTop
		{
			get{ return this.propMarginTop;}
			set{ this.propMarginTop = value; FireChangedEvent();}
		}

		internal int propMarginBottom = 5;
		[BrowsableAttribute(true), CategoryAttribute("Legend"), NotifyParentPropertyAttribute(true), DefaultValue(5), DescriptionAttribute("Defines the bottom margin within the legend object's drawing area.")]
		public int MarginBottom
		{
			get{ return this.propMarginBottom;}
			set{ this.propMarginBottom = value; FireChangedEvent();}
		}

		bool autoTextColor = false;
		[BrowsableAttribute(true), CategoryAttribute("Legend"), NotifyParentPropertyAttribute(true), Description("Setting this property to true will color the legend item text color to the same color as the series it represents.")]
		public bool AutoTextColor
		{
			get{ return this.autoTextColor;}
			set{
				if(autoTextColor != value)
				{
					autoTextColor = value;
					this.FireChangedEvent(this.Rectangle);
				}
			}
		}

		/// <summary>
		/// LegendObject falls back to this value when its series has MarkerType.None.
		/// </summary>
		internal MarkerType chartMarkerType = MarkerType.None;

		/// <summary>
		/// This is one box position shared by all entries; each entry paints in its own translated
		/// coordinates, so every box lands at the same offset within its entry.
		/// </summary>
		internal Point boxLocation = new Point();

		/// <summary>
		/// This is the shared text area for every entry's label; LegendObject reads its location
		/// and size and derives a widened width from it for rotated text.
		/// </summary>
		internal Rectangle textRectangle = new Rectangle();

		internal TextPainter textPainter = null;

		/// <summary>
		/// The list stays null until ReconcileLegend creates it, so AddLegendObject needs
		/// ReconcileLegend to have run first.
		/// </summary>
		private ArrayList legendObjects = null;

		/// <summary>
		/// The tooltip text goes into the image map output; changing it raises no change event.
		/// </summary>
		internal string propTooltipText = "Legend";
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), CategoryAttribute("Data"), BrowsableAttribute(true), NotifyParentPropertyAttribute(true), DefaultValue("Legend"), Description("Indicates the text to display in the popup tooltip.")]
		public string TooltipText
		{
			get{ return propTooltipText;}
			set{ propTooltipText = value;}
		}

		internal SmoothingMode legendSmoothingMode = SmoothingMode.AntiAlias;
		[BrowsableAttribute(false), NotifyParentPropertyAttribute(true), DefaultValue(SmoothingMode.AntiAlias), ReadOnlyAttribute(false), Description("Modifies smoothing mode (anti-aliasing) of lines and curves of chart.")]
		public SmoothingMode SmoothingMode
		{
			get{ return this.legendSmoothingMode;}
			// Invalid is mapped to None before storing, and unlike the layout setters this one
			// raises no change event.
			set{ if(value == SmoothingMode.Invalid)
					 value = SmoothingMode.None;
				this.legendSmoothingMode = value;}
		}

		/// <summary>
		/// Fields are assigned directly rather than through the setters, so no change events fire
		/// and AlignBoxes is not called here; this form always starts with one column.
		/// </summary>
		public Legend(bool newDisplayHorizontal, LegendBoxAlignment newBoxAlignment, Size newBoxSize)
		{
			this.boxSize = newBoxSize;
			this.numColumns = 1;
			this.displayHorizontal = newDisplayHorizontal;
			this.boxAlignment = newBoxAlignment;
			this.CommonConstructorDefaults();
		}

		/// <summary>
		/// This constructor takes the column count as given, without the positive check that the
		/// NumberOfColumns setter applies, and it always turns horizontal display off.
		/// </summary>
		public Legend(int newNumberOfColumns, LegendBoxAlignment newBoxAlignment, Size newBoxSize)
		{
			this.boxSize = newBoxSize;
			this.numColumns = newNumberOfColumns;
			this.displayHorizontal = false;
			this.boxAlignment = newBoxAlignment;
			this.CommonConstructorDefaults();
		}

		internal void ReconcileLegend(SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper)
		{
			// A new list replaces the old one, so entries from an earlier reconcile are dropped,
			// not merged.
			legendObjects = new ArrayList();
			// The marker type must be stored before InstantiateLegendObjects, because each new
			// LegendObject reads it in its constructor.
			chartMarkerType = chartTypeHelper.GetDefaultMarkerType();
			chartTypeHelper.InstantiateLegendObjects(this, seriesDrawingList);
			ResizeLegendObjects();
			FireChangedEvent(this.Rectangle);
		}

		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
			WriteImageMapRect(output, this.Rectangle, this.ImageMapUrl, TooltipText, this.ImageMapExtraString);
		}

		public override string WriteImageMapString()
		{
			return WriteImageMapRectString(this.Rectangle, this.ImageMapUrl, TooltipText, this.ImageMapExtraString);
		}

		public override void Paint(PaintEventArgs e)
		{
			base.Paint(e);
			if(this.IsVisible)
			{
				// Entry sizes are recomputed on every visible paint as well as in ReconcileLegend.
				ResizeLegendObjects();

				Graphics aGraphics = e.Graphics;
				// The clip and transform are saved so that the caller's graphics state is restored
				// after the entries draw.
				Region originalRegion = aGraphics.Clip;
				Matrix originalTransform = aGraphics.Transform;

				//Set clip to stay within visible chart area
				aGraphics.SetClip(new Rectangle(Location, Size), CombineMode.Intersect);
				// After this translation, each entry's Location is relative to the legend's
				// top-left corner.
				aGraphics.TranslateTransform(this.Location.X, this.Location.Y);
				foreach(LegendObject aLegendObject in legendObjects)
				{
					aLegendObject.Paint(e);
				}
				//Reset graphics transform and clip
				aGraphics.Transform = originalTransform;
				aGraphics.Clip = originalRegion;
			}
		}

		internal void AddLegendObject(LegendObject legendObject)
		{
			legendObjects.Add(legendObject);
		}

		public override bool IsPointInObject(Point p, ChartMouseEventArgs chartArgs)
		{
			// This uses the base one-argument test; on a hit the event args name this legend as
			// sender, and on a miss they are left untouched.
			bool intersects = base.IsPointInObject(p);
			if(intersects)
			{
				chartArgs.Sender = this;
				chartArgs.SenderType = this.GetType();
			}
			return intersects;
		}

		/// <summary>
		/// The element order must match SerializeFromElement exactly. Any exception is passed on to
		/// the caller.
		/// </summary>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				// Base properties go first and the text format last, under the element name
				// "text".
				base.SerializeToElement(writer, flags);
				writer.WriteElementString("boxWidth", this.BoxSize.Width.ToString());
				writer.WriteElementString("boxHeight", this.BoxSize.Height.ToString());
				writer.WriteElementString("boxMode", this.BoxMode.ToString());
				writer.WriteElementString("boxAlignment", this.BoxAlignment.ToString());
				writer.WriteElementString("numberOfColumns", this.NumberOfColumns.ToString());
				writer.WriteElementString("displayHorizontal", this.DisplayHorizontal.ToString());
				writer.WriteElementString("marginLeft", this.MarginLeft.ToString());
				writer.WriteElementString("marginRight", this.MarginRight.ToString());
				writer.WriteElementString("marginTop", this.MarginTop.ToString());
				writer.WriteElementString("marginBottom", this.MarginBottom.ToString());
				writer.WriteElementString("autoTextColor", this.AutoTextColor.ToString());
				this.TextFormat.SerializeToTemplate(writer, flags, "text");
			}
			catch(Exception){ throw; }
		}
		
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			// Any exception ends reading silently: properties already read keep their new values,
			// the rest keep their old ones, and the reader may stop partway through the element.
			try
			{
				// Values pass through the property setters, so changes raise events, BoxAlignment
				// calls AlignBoxes, and a non-positive column count is ignored.
				base.SerializeFromElement(reader, flags);
				int boxWidth = Convert.ToInt32(reader.ReadElementString("boxWidth"));
				int boxHeight = Convert.ToInt32(reader.ReadElementString("boxHeight"));
				this.BoxSize = new Size(boxWidth, boxHeight);
				// Enum names are parsed case-insensitively, so "iconson" still yields IconsOn.
				this.BoxMode = (LegendBoxMode)Enum.Parse(typeof(LegendBoxMode), reader.ReadElementString("boxMode"), true);
				this.BoxAlignment = (LegendBoxAlignment)Enum.Parse(typeof(LegendBoxAlignment), reader.ReadElementString("boxAlignment"), true);
				this.NumberOfColumns = Convert.ToInt32(reader.ReadElementString("numberOfColumns"));
				this.DisplayHorizontal = Convert.ToBoolean(reader.ReadElementString("displayHorizontal"));
				this.MarginLeft = Convert.ToInt32(reader.ReadElementString("marginLeft"));
				this.MarginRight = Convert.ToInt32(reader.ReadElementString("marginRight"));
				this.MarginTop = Convert.ToInt32(reader.ReadElementString("marginTop"));
				this.MarginBottom = Convert.ToInt32(reader.ReadElementString("marginBottom"));
				this.AutoTextColor = Convert.ToBoolean(reader.ReadElementString("autoTextColor"));
				this.TextFormat.SerializeFromTemplate(reader, flags, "text");
			}
			catch(Exception){}
		}

		private void HandleMyTextPainterEvent(object sender, PropertyEventArgs e)
		{
			// This forwards a text painter change as the legend's own, with the area to redraw set
			// to the whole legend rectangle.
			e.InvalidateRect = this.Rectangle;
			this.FirePropertyChangedEvent(e);
		}
	}
}
