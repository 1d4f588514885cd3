/*
 * Holds a whole chart (background, border, title, legend, grid, annotations and series drawings)
 * together with a helper object built from the current chart type, and coordinates layout,
 * painting, mouse interaction, template files and HTML image maps. Change notifications from the
 * parts arrive in PropertyChangedHandler, which either reruns RecalcLayout or raises
 * ChartChangedEvent with a rectangle for the host to repaint. Paint clips to the chart size and
 * draws background, border, grid, legend, title and annotations, and Export and Print render
 * through it. The internal ctrlEvent_ mouse handlers drive a select, drag and resize state machine
 * over shared fields and raise chart and marker mouse events filtered by ChartEventsToEnable.
 * Batch operations switch AutoInvalidate off and restore it afterwards, so part notifications
 * raised during the batch are ignored.
 */
using System;
using System.Resources;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Xml;
using System.IO;
using System.Web.UI;
using System.ComponentModel;
using System.CodeDom;
using System.Runtime.CompilerServices;
using Microsoft.Win32;
using SolvoTro.IxsaVex.SeriesData;


namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The chart model itself, not a control: it takes mouse input through the internal ctrlEvent_
	/// methods and reports areas to redraw through ChartChangedEvent instead of drawing when
	/// something changes.
	/// </summary>
	[
		BrowsableAttribute(true),
		TypeConverter(typeof(ChartConverter)),
		DescriptionAttribute("What type of description needs to go here?"),
		CLSCompliant(true)
	]
	public class Chart 
	{
		/// <summary>
		/// Backing fields for the public properties. Most parts are exposed through getters only
		/// and are created once in the constructor, so callers change the part objects rather than
		/// replacing them.
		/// </summary>
		internal Template				propTemplate;
		internal ChartType				propChartType;
		internal Background				propBackground;
		internal OleDBConnect			propOleDBConnect;
		internal Border					propBorder;
		internal Title					propTitle;
		internal Grid					propGrid;
		internal Legend					propLegend;
		internal AnnotationCollection	propAnnotationList;
		internal ChartEventWrapper		propChartEventsToEnable;
		internal SeriesDrawingCollection propSeriesDrawingList;
		internal string					propImageMapUrl;
		internal string					propTooltipText;
		internal string					propImageMapExtraString;
		internal bool					propEnableWebHotSpots;
		internal bool					propAutoSizeText;
		/// <summary>
		/// Chooses which pages DisplayChartPropertySheet adds and which page it opens on.
		/// </summary>
		internal PropertyPageEnabler	propRunTimeProperties;
		/// <summary>
		/// Gate read by PropertyChangedHandler: while false, change notifications from the parts
		/// are dropped.
		/// </summary>
		internal bool					propAutoInvalidate;
		/// <summary>
		/// Chart size in pixels, used for clipping, whole-chart invalidation rectangles, export
		/// bitmap size, image map coordinates and layout fractions. It starts at -1 by -1.
		/// </summary>
		internal Size					propSize;
		internal SmoothingMode			propSmoothingMode;

		/// <summary>
		/// Built by ChartTypeBase.CreateChartType from propChartType. It is rebuilt in the
		/// constructor, ReadTemplate and ChartTypeChanged, and every series drawing keeps its own
		/// reference through SetChartTypeHelper, so each series has to be handed the new helper
		/// after a rebuild.
		/// </summary>
		internal ChartTypeBase			chartTypeHelper;

		/// <summary>
		/// Cursor last returned by the selected object's GetCursor in MouseMove; drag and resize
		/// steps set it as the current cursor again.
		/// </summary>
		internal System.Windows.Forms.Cursor theCursor;
		/// <summary>
		/// The single selected part; null means nothing is selected.
		/// </summary>
		VisualChartObject				selectedObject = null;
		/// <summary>
		/// Pixels added on every side of the selected rectangle when invalidating, so that
		/// selection graphics drawn just outside the object are repainted too.
		/// </summary>
		int								selectionWidth = 4;
		/// <summary>
		/// Gesture in progress. MouseMove and MouseUp dispatch on it to Resize/ResizeEnd or
		/// Drag/DragEnd.
		/// </summary>
		DragOp							dragOp = DragOp.None;
		SizeHandle						resizeHandle = SizeHandle.None;
		Point							resizeAnchorPoint;			// when resizing the selected object, this is
																	// always the unmovable corner or sizing handle on the object
		Rectangle						lastKnownRectangle;			// this is the selected object's rectangle before
																	// an operation is performed on it, in preparation for sending off
																	// the ChartChanged event
		Size							dragOffset;					// during the drag operation, this offset is
																	// added to the new point to come up with the new point for 
																	// the upper left corner of the rectangle.  This ensures that
																	// when the mouse is moved without resizing occuring, the point
																	// of that the rectangle moves relative to is the same point that
																	// the mouse clicked on
		EventType						eventType = EventType.None;

		internal	string				imageMapText;

		/// <summary>
		/// Drag moves the selected object and Size resizes it through a sizing handle.
		/// </summary>
		private enum DragOp
		{
			None = 0,
			Drag = 1,
			Size = 2
		}

		#region Template Properties

		/// <summary>
		/// Read-only in the property grid. Editing goes through TemplateEditor, and the property is
		/// hidden from designer serialization.
		/// </summary>
		[
		BrowsableAttribute(true),
		DescriptionAttribute("Press the button to see template options."),
		Editor(typeof(TemplateEditor), typeof(System.Drawing.Design.UITypeEditor)),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		ReadOnlyAttribute(true),
		CategoryAttribute("Appearance")
		]
		public Template Template
		{
			get{return propTemplate;}
		}
	
		                       #endregion

		#region Chart Properties

		/// <summary>
		/// The setter rebuilds the chart type helper and reconciles all series through
		/// ChartTypeChanged, so assigning the same value again still redoes that work.
		/// </summary>
		[
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DescriptionAttribute("Determines the chart type."),
		CategoryAttribute("Appearance")
		]
		public ChartType ChartType
		{
			get{return propChartType;}
			set
			{
				propChartType = value;
				// propChartType has to be stored first because ChartTypeChanged builds the new
				// helper from the field.
				ChartTypeChanged();
			}
		}

		[
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DescriptionAttribute("Expand to see background properties."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		PersistenceModeAttribute(PersistenceMode.InnerProperty),
		CategoryAttribute("Appearance")
		]
		public Background Background
		{
			get{return propBackground;}
		}

		[
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DescriptionAttribute("Expand to see Ole DB connection properties."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		PersistenceModeAttribute(PersistenceMode.InnerProperty),
		CategoryAttribute("Data")
		]
		public OleDBConnect OleDBConnect
		{
			get{return propOleDBConnect;}
		}

		[
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		PersistenceModeAttribute(PersistenceMode.InnerProperty),
		CategoryAttribute("Appearance")
		]
		public Border Border
		{
			get{return propBorder;}
		}

		[
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DescriptionAttribute("Expand to see title properties."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		PersistenceModeAttribute(PersistenceMode.InnerProperty),
		ReadOnlyAttribute(true),
		CategoryAttribute("Chart Objects")
		]
		public Title ChartTitle
		{
			get{return propTitle;}
		}

		[
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DescriptionAttribute("Expand to see Grid properties."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		PersistenceModeAttribute(PersistenceMode.InnerProperty),
		CategoryAttribute("Chart Objects")
		]
		public Grid Grid
		{
			get{return propGrid;}
		}

		[
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DescriptionAttribute("Expand to see Legend properties."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		PersistenceModeAttribute(PersistenceMode.InnerProperty),
		CategoryAttribute("Chart Objects")
		]
		public Legend Legend
		{
			get{return propLegend;}
		}

		[
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DefaultValue(0),
		DescriptionAttribute("Press the button to pop up the annotation list dialog."),
		Editor(typeof(AnnotationListEditor), typeof(System.Drawing.Design.UITypeEditor)),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		PersistenceModeAttribute(PersistenceMode.InnerProperty),
		CategoryAttribute("Chart Objects")
		]
		public AnnotationCollection AnnotationList
		{
			get{return propAnnotationList;}
		}

		[
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DescriptionAttribute("Expand to see possible Chart events."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		PersistenceModeAttribute(PersistenceMode.InnerProperty)
		]
		public ChartEventWrapper ChartEventsToEnable
		{ 
			get{return propChartEventsToEnable;}
		}

		[
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DefaultValue(0),
		DescriptionAttribute("Press the button to pop up the SeriesDrawingList dialog."),
		Editor(typeof(SeriesDrawingListEditor), typeof(System.Drawing.Design.UITypeEditor)),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		PersistenceModeAttribute(PersistenceMode.InnerProperty),
		CategoryAttribute("Data")
		]
		public SeriesDrawingCollection SeriesDrawingList
		{
			get{return propSeriesDrawingList;}
		}

		/// <summary>
		/// Emitted as the HREF of the whole-chart AREA in both image map writers, after HTML
		/// attribute encoding.
		/// </summary>
		[
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DefaultValue(""),
		DescriptionAttribute("Indicates the URL to load when the chart is clicked on."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public string ImageMapUrl
		{
			get{return propImageMapUrl;}
			set{propImageMapUrl = value;}
		}

		[
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DefaultValue(""),
		DescriptionAttribute("Indicates the text to display in the popup tooltip."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public string TooltipText
		{
			get{return propTooltipText;}
			set{propTooltipText = value;}
		}

		/// <summary>
		/// Appended to the whole-chart AREA tag exactly as given, right after the closing quote of
		/// ALT. It therefore has to bring its own leading space and is not encoded.
		/// </summary>
		[
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DefaultValue(""),
		DescriptionAttribute("Specifies an extra string to embed in the chart's image map entry."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public string ImageMapExtraString
		{
			get{return propImageMapExtraString;}
			set{propImageMapExtraString = value;}
		}

		/// <summary>
		/// Only RenderImageMap checks this flag; GetImageMap builds the map whatever its value.
		/// </summary>
		[
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DefaultValue(true),
		DescriptionAttribute("Specifies whether or not to enable hot spots for web images."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public bool EnableWebHotSpots
		{
			get{return propEnableWebHotSpots;}
			set{propEnableWebHotSpots = value;}
		}
		
		/// <summary>
		/// RefreshProperties.All makes the property grid reread every property, so the title and
		/// annotation values it changes show up at once.
		/// </summary>
		[
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DefaultValue(true),
		DescriptionAttribute("Toggles all the element level AutoSizeText properties."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible),
		RefreshProperties(RefreshProperties.All)
		]
		public bool AutoSizeText
		{
			get{return propAutoSizeText;}
			set
			{
				// The value is copied once to the title and to each annotation in the list at this
				// moment. The legend and grid are not touched here.
				propAutoSizeText = value;
				ChartTitle.AutoSizeText = propAutoSizeText;
				foreach (Annotation a in propAnnotationList)
				{
					a.AutoSizeText = propAutoSizeText;
				}
			}
		}

		[
		BrowsableAttribute(true),
		NotifyParentProperty(true),
		DescriptionAttribute("Expand to see run-time property options."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		PersistenceModeAttribute(PersistenceMode.InnerProperty)
		]
		public PropertyPageEnabler RunTimeProperties
		{
			get {return propRunTimeProperties;}
		}

		[
			BrowsableAttribute(false),
			DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public bool AutoInvalidate
		{
			get{return propAutoInvalidate;}
			set{propAutoInvalidate = value;}
		}
	
		/// <summary>
		/// The setter only stores the size. Repositioning the parts is done by
		/// BestFitControlsInChart, ResizeAndRepositionChartObjects or QuickLayout.
		/// </summary>
		[
			BrowsableAttribute(false),
		]
		public System.Drawing.Size Size
		{
			get{return propSize;}
			set{ propSize = value;}
		}
		[
			ReadOnly(false),
			DefaultValue(System.Drawing.Drawing2D.SmoothingMode.AntiAlias),
			Description("Modifies smoothing mode (anti-aliasing) of lines and curves of chart."),
			BrowsableAttribute(false),
			NotifyParentProperty(true),
		]
		public SmoothingMode SmoothingMode
		{
			get{return propSmoothingMode;}
			set
			{
				// Paint assigns this value straight to Graphics.SmoothingMode, which rejects
				// SmoothingMode.Invalid, so Invalid is stored as None.
				if (value == SmoothingMode.Invalid)
				{
					value = SmoothingMode.None;
				}
				propSmoothingMode = value;
			}
		}
		#endregion

        #region Constructors/Destructors/Cloning

		/// <summary>
		/// A 2D bar chart with no series, a title, a legend and a grid. The size stays -1 by -1
		/// until the chart is first sized (see GalriRexChart.InitDefaultSeries).
		/// </summary>
		public Chart()
		{
			propTemplate = new Template();
			propChartType = ChartType.Bar2D;
			CreateBackground();
			CreateBorder();
			CreateTitle();
			CreateLegend();
			CreateGrid();
			propOleDBConnect = new OleDBConnect();
			// OleDBConnect has no Create helper, so its change subscription is made here.
			propOleDBConnect.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propAnnotationList = new AnnotationCollection();
			propChartEventsToEnable = new ChartEventWrapper();
			propSeriesDrawingList = new SeriesDrawingCollection();
			propRunTimeProperties = new PropertyPageEnabler();
			propImageMapUrl = "";
			propTooltipText = "Chart";
			propImageMapExtraString = "";
			propAutoInvalidate = true;
			propSize = new Size(-1, -1);
			propSmoothingMode = SmoothingMode.AntiAlias;

			// The helper is built last because SetSupportData and ActivateAxis take the series
			// list and grid, which must exist by this point.
			chartTypeHelper = ChartTypeBase.CreateChartType(propChartType);
			chartTypeHelper.SetSupportData(SeriesDrawingList, Grid);
			chartTypeHelper.ActivateAxis(SeriesDrawingList, Grid);
		}

		/// <summary>
		/// Removes this chart's PropertyChangedHandler from the parts. Delegate equality compares
		/// target and method, so a freshly built delegate removes the matching earlier
		/// subscription.
		/// </summary>
		~Chart()
		{
			UnregisterForEvents();
		}

		/// <summary>
		/// Mirrors the subscriptions made by the Create helpers and the constructor, and also
		/// covers each annotation currently in AnnotationList.
		/// </summary>
		protected void UnregisterForEvents()
		{
			propBackground.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propBorder.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propGrid.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propLegend.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propTitle.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propOleDBConnect.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			foreach (Annotation a in AnnotationList)
			{
				a.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			}
		}

		#endregion

		#region IO

		/// <summary>
		/// Saves the chart as an indented XML template whose root element is "chart". A null
		/// encoding makes XmlTextWriter write UTF-8. Exceptions only reach debug output, so the
		/// caller is not told about a failed write.
		/// </summary>
		public void WriteTemplate(string filename, TemplateFlags flags)
		{
			try
			{
				XmlTextWriter writer = new XmlTextWriter(filename, null);
				writer.Formatting = Formatting.Indented;
				writer.WriteStartDocument();
				writer.WriteComment("SolvoTro Chart Template");
				SerializeToTemplate(writer, flags, "chart");
				writer.WriteEndDocument();
				writer.Flush();
				writer.Close();
			}
			catch(Exception e)
			{
				System.Diagnostics.Debug.WriteLine("Exception Thrown: " + e);
			}
		}

		/// <summary>
		/// AutoInvalidate is switched off while parts are overwritten from the file, so their
		/// change notifications are ignored until the whole template is loaded.
		/// </summary>
		public void ReadTemplate(string filename, TemplateFlags flags)
		{	
			bool oldAutoInvalidate = this.AutoInvalidate;
			this.AutoInvalidate = false;
			try
			{
				XmlTextReader reader = new XmlTextReader(filename);
				// With no resolver, DTDs and external entities named in the file are not fetched.
				reader.XmlResolver = null;
				SerializeFromTemplate(reader, flags, "chart");
				reader.Close();

				System.Diagnostics.Debug.WriteLine(this.ToString());
			
				// SerializeFromTemplate assigns propChartType directly and not through the
				// ChartType property, so ChartTypeChanged never runs. The helper is rebuilt here
				// and handed to every series.
				chartTypeHelper = null;
				chartTypeHelper = ChartTypeBase.CreateChartType(this.propChartType);
				chartTypeHelper.SetSupportData(SeriesDrawingList,Grid);
				chartTypeHelper.ActivateAxis(SeriesDrawingList, Grid);

				foreach(SeriesDrawing sd in this.SeriesDrawingList)
				{
					sd.SetChartTypeHelper(chartTypeHelper);
				}
				// Marks every series as reconciled before the data pass; this runs while
				// AutoInvalidate is still off.
				ReconcileDataAndRecalcForCodeGen();
			}
			catch(Exception e)
			{
				System.Diagnostics.Debug.WriteLine("Exception Thrown: " + e);
			}
			// The flag is restored and the data pass rerun even when loading threw, so the layout
			// matches whatever state the parts ended up in.
			this.AutoInvalidate = oldAutoInvalidate;

			ReconcileDataAndRecalc();
		}

		/// <summary>
		/// Element order here must match SerializeFromTemplate exactly, because the reader consumes
		/// elements strictly in sequence with ReadStartElement and ReadElementString.
		/// </summary>
		protected void SerializeToTemplate(XmlTextWriter writer, TemplateFlags flags, string elementName)
		{
			try
			{
				writer.WriteStartElement(elementName);
					
				// Scalar settings come first as text elements, for example
				// <chartType>Bar2D</chartType><width>400</width>, and the parts follow in a fixed
				// order.
				writer.WriteElementString("chartType", this.ChartType.ToString());
				writer.WriteElementString("width", Size.Width.ToString());
				writer.WriteElementString("height", Size.Height.ToString());
				writer.WriteElementString("imageMapUrl", ImageMapUrl);
				writer.WriteElementString("tooltipText", TooltipText);

				Background.SerializeToTemplate(writer, flags, "chartBackground");
				Border.SerializeToTemplate(writer, flags, "chartBorder");
				SeriesDrawingList.SerializeToTemplate(writer, flags, "seriesDrawingList");
				Grid.SerializeToTemplate(writer, flags, "grid");
				ChartTitle.SerializeToTemplate(writer, flags, "chartTitle");
				Legend.SerializeToTemplate(writer, flags, "legend");
				AnnotationList.SerializeToTemplate(writer, flags, "annotationList");
		            
				writer.WriteEndElement();
			}
			catch (Exception e)
			{
				System.Diagnostics.Debug.WriteLine("Exception Thrown: " + e);
			}
		}

		/// <summary>
		/// Reads the elements in the same order SerializeToTemplate wrote them. A missing or
		/// reordered element throws, the exception is logged, and whatever was read before it stays
		/// applied.
		/// </summary>
		protected void SerializeFromTemplate(XmlTextReader reader, TemplateFlags flags, string elementName)
		{

			try
			{
				reader.ReadStartElement(elementName);

				// Parsing ignores case, so "bar2d" and "Bar2D" both give ChartType.Bar2D. A name
				// that is not in the enum throws.
				propChartType =  (ChartType) System.Enum.Parse(typeof(ChartType),reader.ReadElementString("chartType"),true);
				// Convert.ToInt32 throws on non-numeric text, which stops the read at this point.
				int w = System.Convert.ToInt32(reader.ReadElementString("width"));
				int h = System.Convert.ToInt32(reader.ReadElementString("height"));
				Size s = new Size(w,h);
				Size = s;
				ImageMapUrl = reader.ReadElementString("imageMapUrl");
				TooltipText = reader.ReadElementString("tooltipText");

				Background.SerializeFromTemplate(reader, flags, "chartBackground");
				Border.SerializeFromTemplate(reader, flags, "chartBorder");
				SeriesDrawingList.SerializeFromTemplate(reader, flags, "seriesDrawingList");
				Grid.SerializeFromTemplate(reader, flags, "grid");
				ChartTitle.SerializeFromTemplate(reader, flags, "chartTitle");
				Legend.SerializeFromTemplate(reader, flags, "legend");
				AnnotationList.SerializeFromTemplate(reader, flags, "annotationList");
		            
				reader.ReadEndElement();
			}
			catch (Exception e)
			{
				System.Diagnostics.Debug.WriteLine("Exception Thrown: " + e);
			}
		}

		/// <summary>
		/// Uses "ChartImageMap" as the MAP name.
		/// </summary>
		public string GetImageMap()
		{
			return GetImageMap("ChartImageMap");
		}

		/// <summary>
		/// Builds the HTML MAP markup as a string. An empty name becomes "chartmap". Areas are
		/// written for the title, annotations, legend and grid, then one rectangle covering the
		/// whole chart. In an HTML image map the first matching AREA wins, so the whole-chart area
		/// is only a fallback for points no part claims.
		/// </summary>
		public string GetImageMap(string ImageMapName)
		{
			string str="";
			str= "";
			str += System.Environment.NewLine;
			str += "<";
			str += "MAP NAME=";
			str += "\"";
			if (ImageMapName.Length > 0) 
			{
				str += ImageMapName.ToString();
			} 
			else 
			{
				str += "chartmap";
			}
			str += "\"";
			str += ">";
	
			str +=	propTitle.WriteImageMapString();

			str +=	propAnnotationList.WriteImageMapString();


			str +=	propLegend.WriteImageMapString();
	
			str +=	propGrid.WriteImageMapString();
	
			str += System.Environment.NewLine;
			str += "<";
			str += "AREA SHAPE=";
			str += "RECT";
			str += " ";
			str += "COORDS=";
			str += "\"";

			Point start = new Point(0,0);
			// The whole-chart area runs from the origin to the chart size; for a 400 by 300 chart
			// it gives COORDS="0,0 400,300".
			Point end = new Point(Size.Width, Size.Height);

			str += string.Format("{0},{1} {2},{3}", start.X, start.Y, end.X, end.Y);

			str += "\"";

			str += " ";
			str += "HREF=";
			str += "\"";
			// The URL and the tooltip are attribute-encoded. The extra string is appended inside
			// the AREA tag right after ALT.
			str += System.Web.HttpUtility.HtmlAttributeEncode(ImageMapUrl);
			str += "\"";

			str += " ";
			str += "ALT=";
			str += "\"";
			str += System.Web.HttpUtility.HtmlAttributeEncode(TooltipText);
			str += "\"";

			// Written without encoding straight after the ALT attribute, before the tag closes.
			str += ImageMapExtraString;
			str += ">";
			str += System.Environment.NewLine;
			str += "</";
			str += "MAP";
			str += ">";
			str += System.Environment.NewLine;

			return str;
		}

		/// <summary>
		/// Writes the same markup as GetImageMap, but to an HtmlTextWriter, through the parts'
		/// WriteImageMapInfo instead of WriteImageMapString, and only when EnableWebHotSpots is
		/// true. Changes to one of the two writers need matching changes in the other.
		/// </summary>
		internal void RenderImageMap(System.Web.UI.HtmlTextWriter output, string ImageMapName)
		{
			if (propEnableWebHotSpots == false) 
			{
				return;
			}

			output.Write(output.NewLine);
			output.Write('<');
			output.Write("MAP NAME=");
			output.Write('"');
			if (ImageMapName.Length > 0) 
			{
				output.Write(ImageMapName.ToString());
			} 
			else 
			{
				output.Write("chartmap");
			}
			output.Write('"');
			output.Write('>');

			propTitle.WriteImageMapInfo(output);

			propAnnotationList.WriteImageMapInfo(output);

			propLegend.WriteImageMapInfo(output);

			propGrid.WriteImageMapInfo(output);

			output.Write(output.NewLine);
			output.Write('<');
			output.Write("AREA SHAPE=");
			output.Write("RECT");
			output.Write(' ');
			output.Write("COORDS=");
			output.Write('"');

			Point start = new Point(0,0);
			Point end = new Point(Size.Width, Size.Height);

			output.Write(string.Format("{0},{1} {2},{3}", start.X, start.Y, end.X, end.Y));
             
			output.Write('"');

			output.Write(' ');
			output.Write("HREF=");
			output.Write('"');
			output.Write(System.Web.HttpUtility.HtmlAttributeEncode(ImageMapUrl));
			output.Write('"');

			output.Write(' ');
			output.Write("ALT=");
			output.Write('"');
			output.Write(System.Web.HttpUtility.HtmlAttributeEncode(TooltipText));
			output.Write('"');

			output.Write(ImageMapExtraString);
			output.Write('>');
			output.Write(output.NewLine);
			output.Write("</");
			output.Write("MAP");
			output.Write('>');
			output.Write(output.NewLine);
		}
		#endregion

		#region Helpers

		/// <summary>
		/// Creates the title only if none exists, then subscribes. Each call adds another
		/// subscription, so calling it twice makes PropertyChangedHandler run twice for each title
		/// change.
		/// </summary>
		private void CreateTitle()
		{
			if (propTitle == null)
			{
				propTitle = new Title();
			}

			//Register this class with the Title object to receive Property Change Notifications.
			propTitle.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}

		/// <summary>
		/// Same create-if-null-then-subscribe pattern as CreateTitle, for the legend.
		/// </summary>
		private void CreateLegend()
		{
			if (propLegend == null)
			{
				propLegend = new Legend();
			}

			//Register this class with the Legend object to receive Property Change Notifications.
			propLegend.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}

		/// <summary>
		/// Same create-if-null-then-subscribe pattern, for the grid.
		/// </summary>
		private void CreateGrid()
		{
			if (propGrid == null)
			{
				propGrid = new Grid();
			}

			//Register this class with the Grid object to receive Property Change Notifications.
			propGrid.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}

		/// <summary>
		/// Same create-if-null-then-subscribe pattern, for the background.
		/// </summary>
		private void CreateBackground()
		{
			if (propBackground == null)
			{
				propBackground = new Background();
			}

			//Register this class with the Background object to receive Property Change Notifications.
			propBackground.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}

		/// <summary>
		/// Same create-if-null-then-subscribe pattern, for the border.
		/// </summary>
		private void CreateBorder()
		{
			if (propBorder == null)
			{
				propBorder = new Border();
			}

			//Register this class with the Border object to receive Property Change Notifications.
			propBorder.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}		
		#endregion	

		#region Public Functions

		/// <summary>
		/// Sets the size and places the title, legend and grid at fixed percentages using integer
		/// arithmetic, which truncates. For 600 by 400: title at (200,12) sized 200x40, legend at
		/// (462,100) sized 120x212, grid at (18,60) sized 420x320. Annotations are not moved.
		/// </summary>
		public void BestFitControlsInChart(Size s)
		{
			this.Size = s;
			
			ChartTitle.Location = new System.Drawing.Point(Size.Width / 2 - Size.Width / 6, Size.Height * 3 / 100);
			ChartTitle.Size = new System.Drawing.Size(Size.Width / 3, Size.Height / 10);
			
			Legend.Location = new System.Drawing.Point(Size.Width * 77 / 100, Size.Height * 25 / 100);
			Legend.Size = new System.Drawing.Size(Size.Width / 5, Size.Height * 53 / 100);

			Grid.Location = new System.Drawing.Point(Size.Width * 3 / 100, Size.Height * 15 / 100);
			Grid.Size = new System.Drawing.Size(Size.Width * 7 / 10, Size.Height * 80 / 100);

			RecalcLayout();		
		}

		/// <summary>
		/// Each part scales its own position and size from oldSize to newSize, annotations
		/// included. The chart's Size is not changed here, so the caller sets it.
		/// </summary>
		public void ResizeAndRepositionChartObjects(Size oldSize, Size newSize)
		{
			ChartTitle.ResizeAndRepositionProportionally(oldSize, newSize);
			Legend.ResizeAndRepositionProportionally(oldSize, newSize);
			Grid.ResizeAndRepositionProportionally(oldSize, newSize);
			foreach (Annotation a in AnnotationList)
			{
				a.ResizeAndRepositionProportionally(oldSize, newSize);
			}
			RecalcLayout();
		}

		/// <summary>
		/// Places the title, legend and grid from fractions of the chart size. An unknown layout
		/// value returns at once without a relayout.
		/// </summary>
		public void QuickLayout(QuickLayoutType Layout)
		{
			LayoutInfo info = new LayoutInfo();

			// positions and sizes are fractions of the chart size
			switch (Layout)
			{
				case QuickLayoutType.LayoutGridLeftTitleTopLegendBottom:
					info.gridX = 0.05f; info.gridY = 0.2f; info.gridWidth = 0.7f; info.gridHeight = 0.75f;
					info.legendX = 0.8f; info.legendY = 0.3f; info.legendWidth = 0.15f; info.legendHeight = 0.55f;
					info.titleX = 0.33f; info.titleY = 0.05f; info.titleWidth = 0.33f; info.titleHeight = 0.1f;
					info.name = "LayoutGridLeftTitleTopLegendBottom";
					break;

				case QuickLayoutType.LayoutGridRightTitleTopLegendLeft:
					info.gridX = 0.25f; info.gridY = 0.2f; info.gridWidth = 0.7f; info.gridHeight = 0.75f;
					info.legendX = 0.05f; info.legendY = 0.3f; info.legendWidth = 0.15f; info.legendHeight = 0.55f;
					info.titleX = 0.33f; info.titleY = 0.05f; info.titleWidth = 0.33f; info.titleHeight = 0.1f;
					info.name = "LayoutGridRightTitleTopLegendLeft";
					break;

				case QuickLayoutType.LayoutGridLeftTitleBottomLegendRight:
					info.gridX = 0.05f; info.gridY = 0.05f; info.gridWidth = 0.7f; info.gridHeight = 0.75f;
					info.legendX = 0.8f; info.legendY = 0.15f; info.legendWidth = 0.15f; info.legendHeight = 0.55f;
					info.titleX = 0.33f; info.titleY = 0.85f; info.titleWidth = 0.33f; info.titleHeight = 0.1f;
					info.name = "LayoutGridLeftTitleBottomLegendRight";
					break;

				case QuickLayoutType.LayoutGridRightTitleBottomLegendLeft:
					info.gridX = 0.25f; info.gridY = 0.05f; info.gridWidth = 0.7f; info.gridHeight = 0.75f;
					info.legendX = 0.05f; info.legendY = 0.15f; info.legendWidth = 0.15f; info.legendHeight = 0.55f;
					info.titleX = 0.33f; info.titleY = 0.85f; info.titleWidth = 0.33f; info.titleHeight = 0.1f;
					info.name = "LayoutGridRightTitleBottomLegendLeft";
					break;

				case QuickLayoutType.LayoutGridMiddleTitleTopLegendBottom:
					info.gridX = 0.05f; info.gridY = 0.2f; info.gridWidth = 0.9f; info.gridHeight = 0.6f;
					info.legendX = 0.05f; info.legendY = 0.85f; info.legendWidth = 0.9f; info.legendHeight = 0.1f;
					info.titleX = 0.05f; info.titleY = 0.05f; info.titleWidth = 0.9f; info.titleHeight = 0.1f;
					info.name = "LayoutGridMiddleTitleTopLegendBottom";
					break;

				case QuickLayoutType.LayoutGridMiddleTitleBottomLegendTop:
					info.gridX = 0.05f; info.gridY = 0.2f; info.gridWidth = 0.9f; info.gridHeight = 0.6f;
					info.legendX = 0.05f; info.legendY = 0.05f; info.legendWidth = 0.9f; info.legendHeight = 0.1f;
					info.titleX = 0.05f; info.titleY = 0.85f; info.titleWidth = 0.9f; info.titleHeight = 0.1f;
					info.name = "LayoutGridMiddleTitleBottomLegendTop";
					break;

				case QuickLayoutType.LayoutGridBottomTitleTopLegendMiddle:
					info.gridX = 0.05f; info.gridY = 0.35f; info.gridWidth = 0.9f; info.gridHeight = 0.6f;
					info.legendX = 0.05f; info.legendY = 0.2f; info.legendWidth = 0.9f; info.legendHeight = 0.1f;
					info.titleX = 0.05f; info.titleY = 0.05f; info.titleWidth = 0.9f; info.titleHeight = 0.1f;
					info.name = "LayoutGridBottomTitleTopLegendMiddle";
					break;

				case QuickLayoutType.LayoutGridBottomTitleMiddleLegendTop:
					info.gridX = 0.05f; info.gridY = 0.35f; info.gridWidth = 0.9f; info.gridHeight = 0.6f;
					info.legendX = 0.05f; info.legendY = 0.05f; info.legendWidth = 0.9f; info.legendHeight = 0.1f;
					info.titleX = 0.05f; info.titleY = 0.2f; info.titleWidth = 0.9f; info.titleHeight = 0.1f;
					info.name = "LayoutGridBottomTitleMiddleLegendTop";
					break;

				case QuickLayoutType.LayoutGridTopTitleMiddleLegendBottom:
					info.gridX = 0.05f; info.gridY = 0.05f; info.gridWidth = 0.9f; info.gridHeight = 0.6f;
					info.legendX = 0.05f; info.legendY = 0.85f; info.legendWidth = 0.9f; info.legendHeight = 0.1f;
					info.titleX = 0.05f; info.titleY = 0.7f; info.titleWidth = 0.9f; info.titleHeight = 0.1f;
					info.name = "LayoutGridTopTitleMiddleLegendBottom";
					break;

				case QuickLayoutType.LayoutGridTopTitleBottomLegendMiddle:
					info.gridX = 0.05f; info.gridY = 0.05f; info.gridWidth = 0.9f; info.gridHeight = 0.6f;
					info.legendX = 0.05f; info.legendY = 0.7f; info.legendWidth = 0.9f; info.legendHeight = 0.1f;
					info.titleX = 0.05f; info.titleY = 0.85f; info.titleWidth = 0.9f; info.titleHeight = 0.1f;
					info.name = "LayoutGridTopTitleBottomLegendMiddle";
					break;

				default:
					return;
			}

			// Products are cast to int, which truncates. For LayoutGridRightTitleTopLegendLeft at
			// 800 by 400, gridX 0.25 gives x = 200 and gridHeight 0.75 gives height = 300. With a
			// non-positive size, such as the initial -1 by -1, positions are left as they were,
			// but RecalcLayout still runs.
			float width = Size.Width;
			float height = Size.Height;
			if (width > 0f && height > 0f)
			{
				ChartTitle.Location = new System.Drawing.Point((int)(info.titleX * width), (int)(info.titleY * height));
				ChartTitle.Size = new System.Drawing.Size((int)(info.titleWidth * width), (int)(info.titleHeight * height));

				Legend.Location = new System.Drawing.Point((int)(info.legendX * width), (int)(info.legendY * height));
				Legend.Size = new System.Drawing.Size((int)(info.legendWidth * width), (int)(info.legendHeight * height));

				Grid.Location = new System.Drawing.Point((int)(info.gridX * width), (int)(info.gridY * height));
				Grid.Size = new System.Drawing.Size((int)(info.gridWidth * width), (int)(info.gridHeight * height));
			}
			RecalcLayout();
		}
		#endregion
		#region Public Functions - Run Time 
		/// <summary>
		/// Receives change notifications from the parts. At most one action is taken, in this
		/// priority: full relayout, then invalidation of the given rectangle, then invalidation of
		/// the whole chart.
		/// </summary>
		public void PropertyChangedHandler(object sender, PropertyEventArgs e)
		{
			if (AutoInvalidate == false)
				return;
			if (e.RecalcLayout == true)
			{
				RecalcLayout();
				return;
			}

			if (e.Invalidate == true)
			{
				// An all-zero rectangle means the whole chart: on a 400 by 300 chart it is sent on
				// as (0,0,400,300).
				if (e.InvalidateRect.X == 0 &&
					e.InvalidateRect.Y == 0 &&
					e.InvalidateRect.Width == 0 && 
					e.InvalidateRect.Height == 0)
				{
					FireChartChangedEvent(new Rectangle(0, 0, Size.Width, Size.Height));
					return;
				}
				FireChartChangedEvent(e.InvalidateRect);
				return;
			}
			
			if (e.InvalidateChart == true)
			{
				FireChartChangedEvent(new Rectangle(0, 0, Size.Width, Size.Height));
				return;
			}
		}

		// series functions
		public int GetSeriesCount() 
		{
			return SeriesDrawingList.Count;
		}

		/// <summary>
		/// Wraps the series in a new SeriesDrawing and returns its index in SeriesDrawingList.
		/// </summary>
		public int AddSeries(SolvoTro.IxsaVex.SeriesData.Series series) 
		{
			SeriesDrawing seriesDrawing = new SeriesDrawing(series);

			return AddSeriesDrawingIntoList(seriesDrawing);
		}

		//This should really only be called internally with the idea being that
		//series drawing is soon to be read into this Series, and becomes part of it.
		internal int AddSeries() 
		{
			SeriesDrawing seriesDrawing = new SeriesDrawing();
			
			return AddSeriesDrawingIntoList(seriesDrawing);
		}

		/// <summary>
		/// The drawing is added first, so its index exists when ReconcileSeriesData receives it.
		/// The helper is attached before reconciling, and drawing properties are reconciled only
		/// when the data reconciled. No layout or repaint is triggered here.
		/// </summary>
		private int AddSeriesDrawingIntoList(SeriesDrawing seriesDrawing)
		{
			//Add the SD after amending the color.
			int val = (SeriesDrawingList.AddWithDefaultColor(seriesDrawing));
			
			//set the chart type helper on the series 
			//so properties can be appropriatly assigned
			seriesDrawing.SetChartTypeHelper(chartTypeHelper);
			seriesDrawing.IsReconciled = chartTypeHelper.ReconcileSeriesData(seriesDrawing, val);
			if(seriesDrawing.IsReconciled)
				chartTypeHelper.ReconcileSeriesDrawingProperties(seriesDrawing);
			
			return val;
		}

		/// <summary>
		/// Empties the list without a relayout or repaint.
		/// </summary>
		public void RemoveAllSeries()
		{
			SeriesDrawingList.RemoveRange(0,SeriesDrawingList.Count);
		}
		
		public SeriesDrawing GetSeriesDrawing(int index)
		{
			// An out-of-range index returns null instead of throwing.
			if (index < 0 || index >= SeriesDrawingList.Count) 
				return null;

			return (SeriesDrawing) SeriesDrawingList[index];
		}

		// annotation functions
		public Annotation GetAnnotation(int index)
		{
			if (index < 0 || index >= AnnotationList.Count) 
				return null;

			return (Annotation) AnnotationList[index];
		}

		//Internal functions to access axis objects
		internal AxisX GetXAxis()
		{
			return (AxisX)this.Grid.GetAxis(AxisTypes.X);
		}
		internal AxisY GetYAxis()
		{
			return (AxisY)this.Grid.GetAxis(AxisTypes.Y);
		}
		internal AxisXPrime GetXPrimeAxis()
		{
			return (AxisXPrime)this.Grid.GetAxis(AxisTypes.XPrime);
		}
		internal AxisYPrime GetYPrimeAxis()
		{
			return (AxisYPrime)this.Grid.GetAxis(AxisTypes.YPrime);
		}
		internal AxisRadial GetRadialAxis()
		{
			return (AxisRadial)this.Grid.GetAxis(AxisTypes.Radius);
		}
		internal AxisAngular GetAngularAxis()
		{
			return (AxisAngular)this.Grid.GetAxis(AxisTypes.Angle);
		}
		internal AxisPie GetPieAxis()
		{
			return (AxisPie)this.Grid.GetAxis(AxisTypes.Pie);
		}

		//This function is called whenever the chart type changes.
		internal void ChartTypeChanged()
		{
			try
			{
				bool ai = this.AutoInvalidate;
				this.AutoInvalidate = false;

				chartTypeHelper = null;
				chartTypeHelper = ChartTypeBase.CreateChartType(this.propChartType);
				chartTypeHelper.SetSupportData(SeriesDrawingList,Grid);
				chartTypeHelper.ActivateAxis(SeriesDrawingList, Grid);

				foreach(SeriesDrawing sd in this.SeriesDrawingList)
				{
					sd.SetChartTypeHelper(chartTypeHelper);
				}

			
				ReconcileAndRecalcAll();
			
				this.AutoInvalidate = ai;
			}
			catch(Exception e)
			{
				System.Diagnostics.Debug.WriteLine("Exception thrown in ChartTypeChange: " + e);
			}
		}

		/// <summary>
		/// Reconciles series drawings as a whole against the active chart type, not only their
		/// data, then relays out the chart.
		/// </summary>
		public void ReconcileAndRecalcAll()
		{
			try
			{
				bool ai = this.AutoInvalidate;
				this.AutoInvalidate = false;
			

				ReconcileAllDataForActiveChartType();
				
				// For pie charts every series from index 1 onward gets MarkerType.Line; the series
				// at index 0 keeps its marker type.
				if (ChartType.Pie2D == chartTypeHelper.GetChartType() ||
					ChartType.Pie3D == chartTypeHelper.GetChartType())
				{
					for (int i = 1; i < SeriesDrawingList.Count; i++)
					{
						GetSeriesDrawing(i).MarkerType = MarkerType.Line;
					}
				}
				RecalcLayout();

				this.AutoInvalidate = ai;
			}
			catch(Exception e)
			{
				System.Diagnostics.Debug.WriteLine("Exception thrown in ReconcileAll: " + e);
			}
		}

		/// <summary>
		/// Reconciles series data only, through ReconcileDataForAll, and not the drawing
		/// properties, so series appearance set elsewhere is kept. It then activates optional axes
		/// and relays out.
		/// </summary>
		public void ReconcileDataAndRecalc()
		{
			try
			{
				bool ai = this.AutoInvalidate;
				this.AutoInvalidate = false;

				chartTypeHelper.ReconcileDataForAll(SeriesDrawingList);
				chartTypeHelper.ActivateOptionalAxis(SeriesDrawingList, Grid);
				RecalcLayout();

				this.AutoInvalidate = ai;
			}
			catch(Exception e)
			{
				System.Diagnostics.Debug.WriteLine("Exception thrown in ReconcileAll: " + e);
			}
		}
		/// <summary>
		/// Setting IsReconciled on every series first lets the data pass treat each series as
		/// already matched to the chart type.
		/// </summary>
		public void ReconcileDataAndRecalcForCodeGen()
		{
			try
			{
				foreach(SeriesDrawing sd in this.SeriesDrawingList)
				{
					sd.IsReconciled = true;
				}
				ReconcileDataAndRecalc();
			}
			catch(Exception e)
			{
				System.Diagnostics.Debug.WriteLine("Exception thrown in ReconcileAll: " + e);
			}
		}

		/// <summary>
		/// ReconcileSeriesDrawingList followed by ActivateOptionalAxis; the caller is responsible
		/// for suppressing notifications.
		/// </summary>
		protected void ReconcileAllDataForActiveChartType()
		{
			chartTypeHelper.ReconcileSeriesDrawingList(SeriesDrawingList);
			chartTypeHelper.ActivateOptionalAxis(SeriesDrawingList, Grid);
		}

		/// <summary>
		/// Axes are matched to the data, the coordinate system is prepared, grid drawing objects
		/// are generated, and only then is the legend rebuilt. Each step depends on the one before
		/// it.
		/// </summary>
		public void RecalcLayout()
		{
			bool ai = AutoInvalidate;
			// Parts changed during layout would otherwise send notifications that make
			// PropertyChangedHandler call RecalcLayout again from inside itself.
			AutoInvalidate = false;
			
			Grid.ReconcileActiveAxisToData(SeriesDrawingList, chartTypeHelper);
			Grid.PrepareActiveAxisCoordinateSystem();
			Grid.GenerateGridDrawingObjects(SeriesDrawingList, chartTypeHelper);
			Legend.ReconcileLegend(SeriesDrawingList, chartTypeHelper);

			// Sent directly, not through the AutoInvalidate gate, so every relayout ends with a
			// request to repaint the whole chart.
			FireChartChangedEvent(new Rectangle(0, 0, Size.Width, Size.Height));
			AutoInvalidate = ai;
		}
		#endregion
		#region Public Functions - Rendering Functionality

		/// <summary>
		/// Draws the chart into e.Graphics, clipped to the chart size. The pre-paint callback draws
		/// above the background and border but below the grid, legend, title and annotations; the
		/// post-paint callback draws on top, after any selection graphics.
		/// </summary>
		public void Paint(PaintEventArgs e, bool drawSelection)
		{
			e.Graphics.SmoothingMode = propSmoothingMode;
			// The caller's clip is saved so it can be put back at the end with
			// CombineMode.Replace.
			Region savedClip = e.Graphics.Clip;

			Rectangle rect = new Rectangle(0, 0, Size.Width, Size.Height);
			e.Graphics.SetClip(rect);

			PaintBackground(e);
			PaintBorder(e);

			if (PrePaintEventDelegate != null)
			{
				PrePaintEventDelegate(e);
			}

			PaintVisualChartObjects(e);
			if (IsVisualObjectSelected() == true)
			{
				if (drawSelection == true)
				{
					selectedObject.PaintSelectionGraphics(e);
				}
			}

			if (PostPaintEventDelegate != null)
			{
				PostPaintEventDelegate(e);
			}
			e.Graphics.SetClip(savedClip, CombineMode.Replace);
		}
		
		/// <summary>
		/// The bitmap is created with the resolution of g and painted without selection graphics.
		/// Until the chart has a positive size, the Bitmap constructor throws for the -1 by -1
		/// default.
		/// </summary>
		public void Export(System.Drawing.Graphics g, string fileName, ImageFormat imageFormat)
		{
			// Some graphic devices (MetaFile) don't like negative Graphics.Transform.ScaleX/Y
			// values, but a normal bitmap export is fine with them. So the chart is painted
			// to a bitmap and then the bitmap is serialized.
			Rectangle r = new Rectangle(new Point(0, 0), this.Size);
			Bitmap bmp = new Bitmap(r.Width, r.Height, g);
			Graphics gBmp = Graphics.FromImage(bmp);
			PaintEventArgs e = new PaintEventArgs(gBmp, r);
			this.Paint(e, false);

			bmp.Save(fileName, imageFormat);
		}

		/// <summary>
		/// Same rendering as the file overload, written to a stream in the given format.
		/// </summary>
		public void Export(System.Drawing.Graphics g, System.IO.Stream s, ImageFormat imageFormat)
		{
			// Some graphic devices (MetaFile) don't like negative Graphics.Transform.ScaleX/Y
			// values, but a normal bitmap export is fine with them. So the chart is painted
			// to a bitmap and then the bitmap is serialized.
			Rectangle r = new Rectangle(new Point(0, 0), this.Size);
			Bitmap bmp = new Bitmap(r.Width, r.Height, g);
			Graphics gBmp = Graphics.FromImage(bmp);
			PaintEventArgs e = new PaintEventArgs(gBmp, r);
			this.Paint(e, false);

			bmp.Save(s, imageFormat);
		}

 		/// <summary>
 		/// Passing true to SetDataObject keeps the bitmap on the clipboard after the application
 		/// exits.
 		/// </summary>
 		public void ExportToClipboard(System.Drawing.Graphics g)
		{
			// Some graphic devices (MetaFile) don't like negative Graphics.Transform.ScaleX/Y
			// values, but a normal bitmap export is fine with them. So the chart is painted
			// to a bitmap and then the bitmap is placed on the clipboard.
			Rectangle r = new Rectangle(new Point(0, 0), this.Size);
			Bitmap bmp = new Bitmap(r.Width, r.Height, g);
			Graphics gBmp = Graphics.FromImage(bmp);
			PaintEventArgs e = new PaintEventArgs(gBmp, r);
			this.Paint(e, false);

			Clipboard.SetDataObject(bmp, true);
		}

		/// <summary>
		/// Shifts the page origin to point for this chart and then puts the caller's transform
		/// back.
		/// </summary>
		public void Print(System.Drawing.Printing.PrintPageEventArgs e, Point point)
		{
			Graphics g = e.Graphics;
			Matrix saveMatrix = g.Transform;
			g.TranslateTransform(point.X, point.Y);
			Print(e);
			g.Transform = saveMatrix;
		}

		public void Print(System.Drawing.Printing.PrintPageEventArgs e)
		{
			Graphics g = e.Graphics;
			g.SmoothingMode = SmoothingMode.AntiAlias;
			// With PageUnit set to Point, one chart pixel prints as one point, a seventy-second of
			// an inch. The Graphics is left in that unit afterwards.
			g.PageUnit = GraphicsUnit.Point;
			Rectangle r = new Rectangle(new Point(0, 0), this.Size);
			PaintEventArgs pe = new PaintEventArgs(g, r);
			this.Paint(pe, false);
		}

		/// <summary>
		/// The fill is inset by the border extent so that it sits inside the border. With an extent
		/// of 3 on a 400 by 300 chart the filled rectangle is (3,3,394,294). Smoothing is off for
		/// crisp edges and restored afterwards.
		/// </summary>
		internal void PaintBackground(PaintEventArgs e)
		{
			SmoothingMode saveSmoothing = e.Graphics.SmoothingMode;
			e.Graphics.SmoothingMode = SmoothingMode.None;
			RectangleF rect = new RectangleF(new PointF(0, 0), this.Size);
			if (propBorder != null)
			{
				int sp = propBorder.GetBorderExtent();
				rect.Inflate(-sp, -sp);
			}
			propBackground.FillRect(e, rect);
			e.Graphics.SmoothingMode = saveSmoothing;
		}
	
		/// <summary>
		/// Passes the border the same inset rectangle as the background fill.
		/// </summary>
		private void PaintBorder(PaintEventArgs e)
		{
			SmoothingMode saveSmoothing = e.Graphics.SmoothingMode;
			e.Graphics.SmoothingMode = SmoothingMode.None;
			RectangleF rect = new RectangleF(new PointF(0, 0), this.Size);
			if (propBorder != null)
			{
				int sp = propBorder.GetBorderExtent();
				rect.Inflate(-sp, -sp);
			}
			propBorder.Paint(e, rect.Location, rect.Size);
			e.Graphics.SmoothingMode = saveSmoothing;
		}
	
		/// <summary>
		/// Annotations are painted last, in list order, so later ones cover earlier ones. An
		/// exception in any part stops the rest of this pass and only reaches debug output.
		/// </summary>
		private void PaintVisualChartObjects(PaintEventArgs e)
		{
			try
			{
				Grid.Paint(e);
				Legend.Paint(e);
				ChartTitle.Paint(e);

				foreach (Annotation a in AnnotationList)
				{
					a.Paint(e);
				}
			}
			catch (Exception exx)
			{
				System.Diagnostics.Debug.WriteLine("Exception Thrown: " + exx);
			}
		}

		/// <summary>
		/// Does not consult AutoInvalidate; the check is made by callers such as
		/// PropertyChangedHandler.
		/// </summary>
		private void FireChartChangedEvent(Rectangle rect)
		{
			if (ChartChangedEventDelegate != null)
			{
				ChartChangedEventArgs args = new ChartChangedEventArgs();
				args.Invalidate = true;
				args.InvalidateRect = rect;
				ChartChangedEventDelegate(this, args);
			}
		}

		#endregion

		#region Public Functions - Design Time Only Functionality

		/// <summary>
		/// Reads a value under the chart's HKLM key. RegistryKey.OpenSubKey returns null for a
		/// missing key, and the resulting exception, like any other, makes this return null; a
		/// missing value also yields null.
		/// </summary>
		public object GetRegValue(string valName)
		{
			try
			{
				RegistryKey rk= Registry.LocalMachine;
				rk = rk.OpenSubKey(@"SOFTWARE\SolvoTro Technologies\IxsaVex\1.0"); 
				object  myData = rk.GetValue(valName);
				return myData;
			}
			catch (Exception )
			{
				return null;
			}
		}

		#endregion

		#region Methods for Property Sheet
		/// <summary>
		/// AutoInvalidate is forced on while the modal dialog is open, so edits repaint the chart
		/// live; the earlier value is restored when the dialog closes.
		/// </summary>
		public void DisplayChartPropertyWindow(System.Windows.Forms.UserControl owner)
		{
			bool ai = this.AutoInvalidate;
			this.AutoInvalidate = true;
			ChartProperties dlg = new ChartProperties(owner);
			dlg.ShowDialog(owner);
			this.AutoInvalidate = ai;
		}

		/// <summary>
		/// Pages are added in a fixed order. Each page appears when its run-time flag or
		/// enableAllPages is set. The start page is set only when its own page was added, so a
		/// start page whose page is hidden is not applied.
		/// </summary>
		public void DisplayChartPropertySheet(bool enableAllPages)
		{
			bool ai = this.AutoInvalidate;
			this.AutoInvalidate = true;
			IxsaVexPropertySheet ps = new IxsaVexPropertySheet();

			// populate the property sheet

			if (propRunTimeProperties.DisplaySeriesPage || enableAllPages)
			{
				SeriesPage page = new SeriesPage();
				page.InitPage(this, ps);
				ps.AddPage(page);

 				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.Series)
 				{
 					ps.SetStartPage(page);
 				}
			}

			if (propRunTimeProperties.DisplayAxisPage || enableAllPages)
			{
				AxisPage page = new AxisPage();
				page.InitPage(this, ps);
				ps.AddPage(page);

				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.Axis)
				{
					ps.SetStartPage(page);
				}
			}

			if (propRunTimeProperties.DisplayLegendPage || enableAllPages)
			{
				LegendPage page = new LegendPage();
				page.InitPage(this, ps);
				ps.AddPage(page);

				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.Legend)
				{
					ps.SetStartPage(page);
				}
			}

			if (propRunTimeProperties.DisplayTitlePage || enableAllPages)
			{
				TitlePage page = new TitlePage();
				page.InitPage(this, ps);
				ps.AddPage(page);

				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.Title)
				{
					ps.SetStartPage(page);
				}
			}

			if (propRunTimeProperties.DisplayGalleryPage || enableAllPages)
			{
				GalleryPage page = new GalleryPage();
				page.InitPage(this, ps);
				ps.AddPage(page);

				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.Gallery)
				{
					ps.SetStartPage(page);
				}
			}

			if (propRunTimeProperties.Display3DPage || enableAllPages)
			{
				ThreeDPage page = new ThreeDPage();
				page.InitPage(this, ps);
				ps.AddPage(page);

				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.ThreeD)
				{
					ps.SetStartPage(page);
				}
			}

			if (propRunTimeProperties.DisplaySystemPage || enableAllPages)
			{
				SystemPage page = new SystemPage();
				page.InitPage(this, ps);
				ps.AddPage(page);

				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.System)
				{
					ps.SetStartPage(page);
				}
			}

			if (propRunTimeProperties.DisplayAnnotationPage || enableAllPages)
			{
				AnnotationPage page = new AnnotationPage();
				page.InitPage(this, ps);
				ps.AddPage(page);

				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.Annotation)
				{
					ps.SetStartPage(page);
				}
			}

			if (propRunTimeProperties.DisplayQuickLayoutPage || enableAllPages)
			{
				QuickLayoutPage page = new QuickLayoutPage();
				page.InitPage(this, ps);
				ps.AddPage(page);

				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.QuickLayout)
				{
					ps.SetStartPage(page);
				}
			}

			if (propRunTimeProperties.DisplayAboutPage || enableAllPages)
			{
				AboutPage page = new AboutPage();
				page.InitPage(this, ps);
				ps.AddPage(page);

				if (propRunTimeProperties.StartingPropertyPage == PropertyPage.About)
				{
					ps.SetStartPage(page);
				}
			}

			ps.ShowDialog();
			this.AutoInvalidate = ai;
		}
		#endregion

		#region Public and Protected Event Handlers
		#region Chart Specific Methods

		/// <summary>
		/// Only a selectable object that accepts the click becomes selected. A different previous
		/// selection is unselected first so its selection graphics are erased. The new selection
		/// rectangle, grown by selectionWidth, is invalidated.
		/// </summary>
		private bool SelectChartObjectHelper(VisualChartObject obj, MouseEventArgs e, Point p)
		{
			if (obj.IsSelectable && obj.SelectObject(e, p))
			{
				if (obj != selectedObject)
				{
					UnselectChartObject();
				}
				selectedObject = obj;
			
				Rectangle inval = selectedObject.Rectangle;
				inval.Inflate(selectionWidth, selectionWidth);
				FireChartChangedEvent(inval);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Tries annotations from last to first, which is topmost first in paint order, then title,
		/// legend and grid. The first hit ends the search. When nothing is hit the current
		/// selection stays, and ctrlEvent_MouseDown decides whether to clear it.
		/// </summary>
		private void SelectChartObject(MouseEventArgs e, Point p)
		{
			VisualChartObject tempObj = null;

			// inverted order!
			for (int i = AnnotationList.Count - 1; i >= 0; i--)
			{
				tempObj = (VisualChartObject) AnnotationList[i];

				if (SelectChartObjectHelper(tempObj, e, p))
				{
					return;
				}
			}
			
			// The || chain short-circuits, so the title is tried before the legend and the legend
			// before the grid.
			if (SelectChartObjectHelper(ChartTitle, e, p) || 
				SelectChartObjectHelper(Legend, e, p) || 
				SelectChartObjectHelper(Grid, e, p))
			{
				return;
			}
		}


		private void UnselectChartObject()
		{
			if (IsVisualObjectSelected() == true)
			{
				selectedObject.UnselectObject();
				// The rectangle is captured before selectedObject is cleared so the area where the
				// selection was drawn can still be invalidated.
				Rectangle inval = selectedObject.Rectangle;
				inval.Inflate(selectionWidth, selectionWidth);
				selectedObject = null;
				FireChartChangedEvent(inval);
			}
		}

		#endregion

		#region Resize Begin/Move/End

		private bool InResizeOp()
		{
			return dragOp == DragOp.Size;
		}

		/// <summary>
		/// Clamps the point into the chart area. On a 400 by 300 chart, (-5,320) becomes (0,300).
		/// </summary>
		private void KeepPointInChart(ref Point p)
		{
			p.X = Math.Min(p.X, Size.Width);
			p.X = Math.Max(p.X, 0);
			p.Y = Math.Min(p.Y, Size.Height);
			p.Y = Math.Max(p.Y, 0);
		}

		/// <summary>
		/// Records the starting rectangle and fixes the anchor at the corner opposite the grabbed
		/// handle. The Top and Left handles anchor at the bottom-right and Right and Bottom at the
		/// top-left. For a rectangle (50,40,200,100) grabbed at UpperRight the anchor is (50,140).
		/// </summary>
		private void ResizeBegin(SizeHandle s)
		{
			if (selectedObject != null)
			{
				System.Windows.Forms.Cursor.Current = theCursor;

				resizeHandle = s;
				
				lastKnownRectangle = selectedObject.Rectangle;

				switch (resizeHandle)
				{
					case SizeHandle.UpperLeft:
					case SizeHandle.Top:
					case SizeHandle.Left:
						resizeAnchorPoint.X = lastKnownRectangle.X + lastKnownRectangle.Width;
						resizeAnchorPoint.Y = lastKnownRectangle.Y + lastKnownRectangle.Height;
						break;

					case SizeHandle.UpperRight:
						resizeAnchorPoint.X = lastKnownRectangle.X;
						resizeAnchorPoint.Y = lastKnownRectangle.Y + lastKnownRectangle.Height;
						break;
					
					case SizeHandle.Right:
					case SizeHandle.LowerRight:
					case SizeHandle.Bottom:
						resizeAnchorPoint.X = lastKnownRectangle.X;
						resizeAnchorPoint.Y = lastKnownRectangle.Y;
						break;

					case SizeHandle.LowerLeft:
						resizeAnchorPoint.X = lastKnownRectangle.X + lastKnownRectangle.Width;
						resizeAnchorPoint.Y = lastKnownRectangle.Y;
						break;
				}

				dragOp = DragOp.Size;

				selectedObject.ResizeBegin(s);
			}
		}

		/// <summary>
		/// Rebuilds the rectangle from the anchor and the clamped mouse point, with a minimum of 20
		/// pixels in each dimension. For UpperLeft with anchor (250,140) and mouse (260,30): x =
		/// min(260,230) = 230, y = 30, width = max(20,-10) = 20, height = 110, so the right edge
		/// stays at 250. Edge handles leave the other dimension unchanged.
		/// </summary>
		private void Resize(Point p)
		{
			System.Diagnostics.Debug.Assert(selectedObject != null);
			if (selectedObject != null)
			{
				KeepPointInChart(ref p);

				// calculate the Point and Rectangle information
				Point pt = new Point(lastKnownRectangle.Location.X, lastKnownRectangle.Location.Y);
				Size sz = new Size(lastKnownRectangle.Size.Width, lastKnownRectangle.Size.Height);
				switch (resizeHandle)
				{
					case SizeHandle.UpperLeft:
						pt.X = Math.Min(p.X, resizeAnchorPoint.X - 20);
						pt.Y = Math.Min(p.Y, resizeAnchorPoint.Y - 20);
						sz.Width = Math.Max(20, resizeAnchorPoint.X - p.X);
						sz.Height = Math.Max(20, resizeAnchorPoint.Y - p.Y);
						break;

					case SizeHandle.UpperRight:
						pt.Y = Math.Min(p.Y, resizeAnchorPoint.Y - 20);
						sz.Width = Math.Max(20, p.X - resizeAnchorPoint.X);
						sz.Height = Math.Max(20, resizeAnchorPoint.Y - p.Y);
						break;

					case SizeHandle.LowerRight:
						sz.Width = Math.Max(20, p.X - resizeAnchorPoint.X);
						sz.Height = Math.Max(20, p.Y - resizeAnchorPoint.Y);
						break;

					case SizeHandle.LowerLeft:
						pt.X = Math.Min(p.X, resizeAnchorPoint.X - 20);
						sz.Width = Math.Max(20, resizeAnchorPoint.X - p.X);
						sz.Height = Math.Max(20, p.Y - resizeAnchorPoint.Y);
						break;

					case SizeHandle.Top:
						pt.Y = Math.Min(p.Y, resizeAnchorPoint.Y - 20);
						sz.Height = Math.Max(20, resizeAnchorPoint.Y - p.Y);
						break;

					case SizeHandle.Left:
						pt.X = Math.Min(p.X, resizeAnchorPoint.X - 20);
						sz.Width = Math.Max(20, resizeAnchorPoint.X - p.X);
						break;

					case SizeHandle.Right:
						sz.Width = Math.Max(20, p.X - resizeAnchorPoint.X);
						break;

					case SizeHandle.Bottom:
						sz.Height = Math.Max(20, p.Y - resizeAnchorPoint.Y);
						break;
				}

				// set the location of the selected object
				selectedObject.Location = pt;
				selectedObject.Size = sz;

				// so, invalidate the old position and send the new position in
				Rectangle inval = lastKnownRectangle;
				int maxSelectWidth = selectionWidth + selectedObject.Border.GetBorderExtent();
				inval.Inflate(maxSelectWidth, maxSelectWidth);
				FireChartChangedEvent(inval);

				// The rectangle is updated after every step while the anchor stays fixed, so the
				// next step invalidates the area just drawn.
				lastKnownRectangle = selectedObject.Rectangle;
				inval = lastKnownRectangle;
				maxSelectWidth = selectionWidth + selectedObject.Border.GetBorderExtent();
				inval.Inflate(maxSelectWidth, maxSelectWidth);
				FireChartChangedEvent(inval);

				selectedObject.Resize(p);
				// Grid geometry feeds the axes and drawing objects, so a grid resize needs a
				// relayout. Paint callbacks can draw anywhere, so they also get the whole-chart
				// repaint that RecalcLayout sends.
				if ((selectedObject is Grid) || (PostPaintEventDelegate != null) || (PrePaintEventDelegate != null))
				{
					RecalcLayout();
				}
				System.Windows.Forms.Cursor.Current = theCursor;
			}
		}

		/// <summary>
		/// dragOp is cleared first, the release point is applied as a final resize step, and then
		/// the object is told the resize has ended.
		/// </summary>
		private void ResizeEnd(Point p)
		{
			dragOp = DragOp.None;
			Resize(p);
			if (selectedObject != null)
			{
				selectedObject.ResizeEnd(p);
			}
		}
		#endregion

		#region Drag Begin/Move/End

		private bool InDragOp()
		{
			return dragOp == DragOp.Drag;
		}

		/// <summary>
		/// The offset is the click point minus the object's location. With the object at (100,50)
		/// and a click at (130,70) the offset is (30,20), so moving the mouse to (200,120) puts the
		/// object at (170,100).
		/// </summary>
		private void DragBegin(Point p)
		{
			System.Windows.Forms.Cursor.Current = theCursor;

			dragOp = DragOp.Drag;
			lastKnownRectangle = selectedObject.Rectangle;
			dragOffset.Width = p.X - selectedObject.Location.X;
			dragOffset.Height = p.Y - selectedObject.Location.Y;
			if (selectedObject != null)
			{
				selectedObject.DragBegin(p);
			}
		}

		private void Drag(Point p)
		{
			System.Windows.Forms.Cursor.Current = theCursor;

			System.Diagnostics.Debug.Assert(selectedObject != null);
			if (selectedObject != null)
			{
				// Only the mouse point is clamped, not the rectangle, so part of the object can
				// still lie past the chart edge.
				KeepPointInChart(ref p);

				Rectangle inval = selectedObject.Rectangle;
				int maxSelectWidth = selectionWidth + selectedObject.Border.GetBorderExtent();
				inval.Inflate(maxSelectWidth, maxSelectWidth);
				FireChartChangedEvent(inval);

				Point pt = new Point(p.X - dragOffset.Width, p.Y - dragOffset.Height);
				
				selectedObject.Location = pt;
				selectedObject.Drag(p);

				inval = selectedObject.Rectangle;
				maxSelectWidth = selectionWidth + selectedObject.Border.GetBorderExtent();
				inval.Inflate(maxSelectWidth, maxSelectWidth);
				FireChartChangedEvent(inval);

				if ((PostPaintEventDelegate != null) || (PrePaintEventDelegate != null))
				{
					RecalcLayout();
				}
			}
		}

		/// <summary>
		/// Unlike ResizeEnd, no final move is applied: the object stays where the last MouseMove
		/// put it.
		/// </summary>
		private void DragEnd(Point p)
		{
			dragOp = DragOp.None;
			if (selectedObject != null)
			{
				selectedObject.DragEnd(p);
			}
		}
		#endregion

		private bool IsVisualObjectSelected()
		{
			return (selectedObject == null) ? false : true;
		}


		/// <summary>
		/// Chart and marker mouse events are raised first, for any button. For the left button a
		/// grabbed sizing handle of the selected object takes precedence over selecting.
		/// </summary>
		internal void ctrlEvent_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			eventType = EventType.MouseClick;
			Point p = new Point(e.X, e.Y);
			ProcessMouseEvent(e, p, eventType, ButtonState.Down);

			if (e.Button == MouseButtons.Left)
			{
				// check for clicking on the size handles
				if (IsVisualObjectSelected() && selectedObject.IsResizable == true)
				{
					SizeHandle theHandle = selectedObject.IsPointInSizingHandle(p);
					if (SizeHandle.None != theHandle)
					{
						ResizeBegin(theHandle);
						return;
					}
				}	
				SelectChartObject(e, p);
				if (IsVisualObjectSelected())
				{
					// Selection can be left unchanged by a click that hits nothing, so the click
					// is tested against the current selection: inside it starts a drag unless the
					// object handles the mouse itself, and outside it clears the selection.
					if (selectedObject.IsPointInObject(p) == true)
					{
						if (!selectedObject.WantsMouseEvent(e, p))
						{
							DragBegin(p);
						}
					}
					else
					{
						UnselectChartObject();
					}
				}
			}
			eventType = EventType.None;
		}

		/// <summary>
		/// Runs an active resize or drag step. When no gesture is active, it sets the cursor from
		/// the selected object while the pointer is over it.
		/// </summary>
		internal void ctrlEvent_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			Point p = new Point(e.X, e.Y);
			eventType = EventType.MouseMove;
			if (InResizeOp())
			{
				Resize(p);
			}
			else if (InDragOp())
			{
				Drag(p);
			}
			else
			{
				if (IsVisualObjectSelected() && (selectedObject.IsPointInObject(p) == true))
				{
					theCursor = selectedObject.GetCursor(p);
					if (theCursor != null)
					{
						System.Windows.Forms.Cursor.Current = theCursor;
					}
					else
					{
						System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
					}
				}
			}

			ProcessMouseEvent(e, p, eventType, ButtonState.None);
			eventType = EventType.None;
		}

		/// <summary>
		/// Ends whichever gesture is active before raising the click-type events with
		/// ButtonState.Up.
		/// </summary>
		internal void ctrlEvent_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			Point p = new Point(e.X, e.Y);
			eventType = EventType.MouseClick;
			if (InResizeOp())
			{
				ResizeEnd(p);
			}
			else if (InDragOp())
			{
				DragEnd(p);
			}
			
			ProcessMouseEvent(e, p, eventType, ButtonState.Up);
			eventType = EventType.None;
		}	

		internal void ctrlEvent_MouseHover(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			Point p = new Point(e.X, e.Y);
			eventType = EventType.MouseHover;
			ProcessMouseEvent(e, p, eventType, ButtonState.None);
			eventType = EventType.None;
		}	

		internal void ctrlEvent_MouseWheel(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			Point p = new Point(e.X, e.Y);
			eventType = EventType.MouseWheel;
			ProcessMouseEvent(e, p, eventType, ButtonState.None);
			eventType = EventType.None;
		}

		/// <summary>
		/// Two independent event families are handled. Chart mouse events go to the topmost part
		/// under the point, and marker mouse events fire only when the grid claims the point.
		/// Whether each family fires is decided by the eventType field, while type goes into the
		/// event args; every caller passes the same value.
		/// </summary>
		private void ProcessMouseEvent(System.Windows.Forms.MouseEventArgs e, Point p, EventType type, ButtonState buttonState)
		{
			if ( (EventType.MouseClick == eventType && propChartEventsToEnable.EnableChartMouseClickEvent) 
				|| (EventType.MouseHover == eventType && propChartEventsToEnable.EnableChartMouseHoverEvent) 
				|| (EventType.MouseMove == eventType && propChartEventsToEnable.EnableChartMouseMoveEvent)
				|| (EventType.MouseWheel == eventType && propChartEventsToEnable.EnableChartMouseWheelEvent) )
			{
				VisualChartObject o = null;
				bool handled = false;
				ChartMouseEventArgs eventArgs = new ChartMouseEventArgs(type, buttonState, p, e.Button, e.Clicks, e.Delta);
				// Hit testing follows the reverse of paint order, annotations from last to first,
				// then title, legend and grid, so the visible top object gets the event.
				for (int i = AnnotationList.Count - 1; i >= 0; i--)
				{
					o = (VisualChartObject) AnnotationList[i];
					System.Diagnostics.Debug.Assert(o is Annotation);
					if (o.IsPointInObject(p, eventArgs) == true)
					{
						handled = true;
						break;
					}
				}

				if (!handled)
				{
					if (ChartTitle.IsPointInObject(p, eventArgs))
					{
						handled = true;
						System.Diagnostics.Debug.Assert(ChartTitle is Title);

					}
				}	

				if (!handled)
				{
					if (Legend.IsPointInObject(p, eventArgs))
					{
						handled = true;
						System.Diagnostics.Debug.Assert(Legend is Legend);
					}
				}

				if (!handled)
				{
					if (Grid.IsPointInObject(p, eventArgs))
					{
						handled = true;
						System.Diagnostics.Debug.Assert(Grid is Grid);
					}
				}

				// When no part claims the point, the event reports the chart itself through
				// SenderType, with no Sender.
				if (!handled)
				{
					eventArgs.Sender = null;
					eventArgs.SenderType = this.GetType();
				}
	
				FireChartMouseEvent(eventArgs);
			}

			if (((EventType.MouseClick == eventType) && (propChartEventsToEnable.EnableMarkerMouseClickEvent))
				|| ((EventType.MouseHover == eventType) && (propChartEventsToEnable.EnableMarkerMouseHoverEvent))
				|| ((EventType.MouseMove == eventType) && (propChartEventsToEnable.EnableMarkerMouseMoveEvent))
				|| ((EventType.MouseWheel == eventType) && (propChartEventsToEnable.EnableMarkerMouseWheelEvent)) )
			{
				bool handled = false;
				MarkerMouseEventArgs eventArgs = new MarkerMouseEventArgs(type, buttonState, p, e.Button, e.Clicks, e.Delta);

				if (Grid.IsPointInObject(p, eventArgs))
				{
					handled = true;
					System.Diagnostics.Debug.Assert(Grid is Grid);
				}

				if (handled)
				{
					FireMarkerMouseEvent(eventArgs);
				}
			}
		}
		#endregion

		#region Event Firing

		public delegate void				ChartChangedEventHandler(object sender, ChartChangedEventArgs e);
		public delegate void				ChartMouseEventHandler(object sender, ChartMouseEventArgs e);
		public delegate void				ChartMarkerEventHandler(object sender, MarkerMouseEventArgs e);
		public delegate void				PostPaintEventHandler(PaintEventArgs e);
		public delegate void				PrePaintEventHandler(PaintEventArgs e);

		/// <summary>
		/// Backing fields for the explicit event accessors below; null means no subscriber.
		/// </summary>
		private ChartChangedEventHandler	ChartChangedEventDelegate;
		private ChartMouseEventHandler		ChartMouseEventClickDelegate;
		private ChartMouseEventHandler		ChartMouseEventMoveDelegate;
		private ChartMouseEventHandler		ChartMouseEventHoverDelegate;
		private ChartMouseEventHandler		ChartMouseEventWheelDelegate;
		private ChartMarkerEventHandler		ChartMarkerEventClickDelegate;
		private ChartMarkerEventHandler		ChartMarkerEventMoveDelegate;
		private ChartMarkerEventHandler		ChartMarkerEventHoverDelegate;
		private ChartMarkerEventHandler		ChartMarkerEventWheelDelegate;
		private PostPaintEventHandler		PostPaintEventDelegate;
		private PrePaintEventHandler		PrePaintEventDelegate;

		/// <summary>
		/// MethodImplOptions.Synchronized on an instance accessor locks on this chart instance, so
		/// subscribing and unsubscribing from several threads do not overwrite each other.
		/// </summary>
		[BrowsableAttribute(false)]
		public event ChartChangedEventHandler ChartChangedEvent
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				ChartChangedEventDelegate += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				ChartChangedEventDelegate -= value;
			}
		}

		[BrowsableAttribute(false)]
		public event ChartMouseEventHandler MouseClickChartEvent
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				ChartMouseEventClickDelegate += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				ChartMouseEventClickDelegate -= value;
			}
		}

		[BrowsableAttribute(false)]
		public event ChartMouseEventHandler MouseMoveChartEvent
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				ChartMouseEventMoveDelegate += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				ChartMouseEventMoveDelegate -= value;
			}
		}

		[BrowsableAttribute(false)]
		public event ChartMouseEventHandler MouseHoverChartEvent
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				ChartMouseEventHoverDelegate += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				ChartMouseEventHoverDelegate -= value;
			}
		}

		[BrowsableAttribute(false)]
		public event ChartMouseEventHandler MouseWheelChartEvent
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				ChartMouseEventWheelDelegate += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				ChartMouseEventWheelDelegate -= value;
			}
		}

		[BrowsableAttribute(false)]
		public event ChartMarkerEventHandler MouseClickMarkerEvent
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				ChartMarkerEventClickDelegate += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				ChartMarkerEventClickDelegate -= value;
			}
		}

		[BrowsableAttribute(false)]
		public event ChartMarkerEventHandler MouseMoveMarkerEvent
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				ChartMarkerEventMoveDelegate += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				ChartMarkerEventMoveDelegate -= value;
			}
		}

		[BrowsableAttribute(false)]
		public event ChartMarkerEventHandler MouseHoverMarkerEvent
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				ChartMarkerEventHoverDelegate += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				ChartMarkerEventHoverDelegate -= value;
			}
		}

		[BrowsableAttribute(false)]
		public event ChartMarkerEventHandler MouseWheelMarkerEvent
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				ChartMarkerEventWheelDelegate += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				ChartMarkerEventWheelDelegate -= value;
			}
		}

		[BrowsableAttribute(false)]
		public event PostPaintEventHandler OnPostPaintEvent
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				PostPaintEventDelegate += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				PostPaintEventDelegate -= value;
			}
		}

		[BrowsableAttribute(false)]
		public event PrePaintEventHandler OnPrePaintEvent
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				PrePaintEventDelegate += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				PrePaintEventDelegate -= value;
			}
		}

		/// <summary>
		/// Picks the delegate matching the eventType field. For EventType.None nothing is called.
		/// </summary>
		private void FireChartMouseEvent(ChartMouseEventArgs eventArgs)
		{
			switch (eventType)
			{
				case EventType.MouseClick:
					if (ChartMouseEventClickDelegate != null)
						ChartMouseEventClickDelegate(this, eventArgs);
					break;

				case EventType.MouseHover:
					if (ChartMouseEventHoverDelegate != null)
						ChartMouseEventHoverDelegate(this, eventArgs);
					break;

				case EventType.MouseMove:
					if (ChartMouseEventMoveDelegate != null)
						ChartMouseEventMoveDelegate(this, eventArgs);
					break;
				
				case EventType.MouseWheel:
					if (ChartMouseEventWheelDelegate != null)
						ChartMouseEventWheelDelegate(this, eventArgs);
					break;
			}
		}

		/// <summary>
		/// Same selection as FireChartMouseEvent, for the marker delegates.
		/// </summary>
		private void FireMarkerMouseEvent(MarkerMouseEventArgs eventArgs)
		{
			switch (eventType)
			{
				case EventType.MouseClick:
					if (ChartMarkerEventClickDelegate != null)
						ChartMarkerEventClickDelegate(this, eventArgs);
					break;

				case EventType.MouseHover:
					if (ChartMarkerEventHoverDelegate != null)
						ChartMarkerEventHoverDelegate(this, eventArgs);
					break;

				case EventType.MouseMove:
					if (ChartMarkerEventMoveDelegate != null)
						ChartMarkerEventMoveDelegate(this, eventArgs);
					break;
				
				case EventType.MouseWheel:
					if (ChartMarkerEventWheelDelegate != null)
						ChartMarkerEventWheelDelegate(this, eventArgs);
					break;
			}
		}
		#endregion

		/// <summary>
		/// Builds a one-line, tag-like summary of the chart and its parts; ReadTemplate writes it
		/// to debug output after loading.
		/// </summary>
		public override string ToString()
		{
			string str;
			str= "<Chart> ";
			str += "ChartType=\"" + ChartType + "\">";
			str += "Size=\"" + Size + "\">";
			str += "ImageMapUrl=\"" + ImageMapUrl + "\">";
			str += "TooltipText=\"" + TooltipText + "\">";
			
			str += Background.ToString();
			str += Border.ToString();
			str += ChartTitle.ToString();
			str += Grid.ToString();
			str += Legend.ToString();
			str += AnnotationList.ToString();
			
			str += " </Chart>";
			return str;
		}
	}
}
