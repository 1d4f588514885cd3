using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Windows.Forms;
using System.Text;

using System.Xml.Serialization;
using System.Xml.Schema;
using System.Xml;

using SolvoTro.IxsaVex.Charting.Serialization;



namespace SolvoTro.IxsaVex.Charting
{
	#region VisualObject
	/// <summary>
	/// The base class for all primatives that can be placed on a chart.
	/// </summary>
	[CLSCompliant(true), Browsable(true)]
	public class VisualObject : PropertyObject
	{
		internal  const  int iSelectionWidth = 5;
		internal  SizeHandles sizeHandles;

		string propImageMapUrl = "";
		/// <summary>
		/// Specifies the URL to load when this object is clicked on.
		/// Must be enabled on the chart.
		/// </summary>
		[
		 Browsable(true),  DesignerSerializationVisibility(DesignerSerializationVisibility.Visible) 
		 ,  DefaultValue("")
		 , NotifyParentProperty(true), Category("Data"), Description("Indicates the URL to load when this object is clicked on.")
		]
		public string ImageMapUrl
		{
			get
			{
				return propImageMapUrl;
			}
			set
			{
				propImageMapUrl = value;
			}
		}		

		string propImageMapExtraString = "";
		/// <summary>
		/// Specifies an extra string to embed in the visual object's image map entry.
		/// Must be enabled on the chart.
		/// </summary>
		[
		 Browsable(true), NotifyParentProperty(true)
		 , Description("Specifies an extra string to embed in the visual object's image map entry.")
		 , DesignerSerializationVisibility(DesignerSerializationVisibility.Visible) 
		   ,  DefaultValue("")
		]
		public string ImageMapExtraString
		{
			get
			{
				return propImageMapExtraString;
			}
			set
			{
				propImageMapExtraString = value;
			}
		}		

		bool isMovable = true;

		/// <summary>
		/// Specifies whether the object is movable.
        /// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Description("Specifies whether the object is movable.")]
		public bool IsMovable
		{
			set
			{
				isMovable = value;
			}
			get
			{
				return isMovable;
			}
		}


		bool isResizable = true;
		/// <summary>
		/// Specifies whether the object is resizable
        /// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Description("Specifies whether the object is resizable")]
		public bool IsResizable
		{
			get
			{
				return isResizable ;
			}
			set
			{
				isResizable = value;
			}
		}

		bool isSelectable = true;
		/// <summary>
		/// Specifies whether the object is selectable
        /// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Description("Specifies whether the object is selectable")]
		public bool IsSelectable
		{
			set
			{
				isSelectable = value;
			}
			get
			{
				return isSelectable;
			}
		}

		bool isSelected = false;
		/// <summary>
		/// Specifies whether the object is selected
        /// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsSelected
		{
			set
			{
				isSelected = value;
			}
			get
			{
				return isSelected;
			}
		}


		bool isMoving = false;
		
		/// <summary>
		/// Specifies whether the object is currently moving
        /// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsMoving
		{
			set
			{
				isMoving = value;
			}
			get
			{
				return isMoving;
			}
		}

		bool isResizing = false;
		/// <summary>
		/// Specifies whether the object is currently being resized
        /// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsResizing
		{
			get
			{
				return isResizing;
			}
			set
			{
				isResizing = value;
			}
		}

		bool isVisible = true;
		
		/// <summary>
		/// Specifies whether or not this object is currently visible.
        /// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		virtual public bool IsVisible
		{
			set
			{
				this.isVisible = value;
			}
			get
			{
				return this.isVisible;
			}
		}

		Point location;
		/// <summary>
		/// Specifies the location of this object.
        /// </summary>
		[Browsable(true), Description("Secifies the location of this object.")]
		public Point Location
		{
			set
			{
				// Fires before and after the change so both the old and the new areas get
				// invalidated. Dropping the first call would leave a ghost at the old position.
				FireChangedEventWithRect();
				location = value;
				// The handles must move with the object, or the handle hit tests would use the
				// stale rectangle.
				sizeHandles.CalcHandles(Location, Size);
				FireChangedEventWithRect();
			}
			get
			{
				return location;
			}
		}
		private bool ShouldSerializeLocation()
		{
			bool shouldSerialize = false;
			// The origin is the default location, and the location is serialized only when it
			// differs.
			if(Location != new Point(0,0))
				shouldSerialize = true;
			return shouldSerialize;
		}
		private void ResetLocation()
		{
			FireChangedEventWithRect();
			Location = new Point(0,0);			
			FireChangedEventWithRect();
		}

		Size size;
		/// <summary>
		/// Specifies the size of this object.
        /// </summary>
		[Browsable(true), Description("Specifies the size of this object.")]
		public Size Size
		{
			set
			{
				// Same before-and-after invalidation as Location. PostHandleSizeChanged runs last
				// so overrides see the new size and handles.
				FireChangedEventWithRect();
				size = value;
				sizeHandles.CalcHandles(Location, Size);
				FireChangedEventWithRect();
				PostHandleSizeChanged();
			}
			get
			{
				return size;
			}
		}
		private bool ShouldSerializeSize()
		{
			bool shouldSerialize = false;
			// 200 by 100 is treated as the default size, and the size is serialized only when it
			// differs.
			if(Size != new Size(200, 100))
				shouldSerialize = true;
			return shouldSerialize;
		}
		private void ResetSize()
		{
			FireChangedEventWithRect();
			Size = new Size(200,100);
			FireChangedEventWithRect();
		}

		/// <summary>
		/// A read only property that returns the location and size of this object combined.
        /// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Rectangle Rectangle
		{
			get
			{
				return new Rectangle(Location, Size);
			}
		}

		/// <summary>
		/// The default constructor.
        /// </summary>
		public VisualObject()
		{
			sizeHandles = new SizeHandles();
		}

		/// <summary>
		/// Fires the changed event with the invalidated rectangle of this object.
        /// </summary>
		protected virtual void PropertyChangedHandler(object sender, PropertyEventArgs e)
		{
			// An all-zero rectangle means the sender supplied no area. Any child change then
			// repaints this whole object, widened by the selection border while selected so the
			// hatched frame is cleared too.
			if(0==e.InvalidateRect.X 
				&& 0==e.InvalidateRect.Y
				&& 0==e.InvalidateRect.Width 
				&& 0==e.InvalidateRect.Height)
			{
				if(IsSelected)
				{
					Rectangle r = this.Rectangle;
					r.Inflate(iSelectionWidth,iSelectionWidth);
					e.InvalidateRect = r;
				}
				else
				{
					e.InvalidateRect = this.Rectangle;
				}
			}

			FirePropertyChangedEvent(e);
		}

		/// <summary>
		/// Fires the changed event with the invalidated rectangle of this object.
		/// Takes into account whether or not the object is selected.
        /// </summary>
		protected virtual void FireChangedEventWithRect()
		{
			if(IsSelected)
			{
				Rectangle r = this.Rectangle;
				r.Inflate(iSelectionWidth,iSelectionWidth);
				FireChangedEvent(r);
			}
			else
			{
				FireChangedEvent(this.Rectangle);
			}
		}

		/// <summary>
		/// Writes out a specifec rectange to an ImageMap association file.
        /// </summary>
		/// <param name="grid">The grid object that represents the location and size of this visual on the chart.</param>
		/// <param name="output">The HtmlTextWriter that will receive the entries to create an ImageMap association.</param>
		/// <param name="rect">The rectangle to write as a region entry to the HtmlTextWriter</param>
		/// <param name="url">Specifies the URL to load when this object is clicked on. Must be valid when URLs are enabled on the chart.</param>
		/// <param name="tooltipText">Specifies the text that appears in the tool tip window of image mapped regions. Must be enabled on the chart.</param>
		/// <param name="customText">Specifies an extra string to embed in the visual object's image map entry. Must be enabled on the chart.</param>
		public void WriteImageMapRect(Grid grid, HtmlTextWriter output, Rectangle rect, String url, String tooltipText, String customText)
		{
			// Converts only the corner from grid to chart coordinates. The size is kept, so the
			// grid and chart scales must match for the region to fit.
			rect.Location = grid.GridToChartCoords( rect.Location);
			WriteImageMapRect(output, rect, url, tooltipText, customText);
		}

		internal String imageMapFormatter = "<AREA SHAPE={0} COORDS=\"{1}\" ALT=\"{2}\" {3}>";
		internal String imageMapUrlFormatter = "<AREA SHAPE={0} COORDS=\"{1}\" HREF=\"{2}\" ALT=\"{3}\" {4}>";

		/// <summary>
		/// Writes out a specifec rectange to an ImageMap association file.
        /// </summary>
		/// <param name="output">The HtmlTextWriter that will receive the entries to create an ImageMap association.</param>
		/// <param name="rect">The rectangle to write as a region entry to the HtmlTextWriter.</param>
		/// <param name="url">Specifies the URL to load when this object is clicked on. Must be valid when URLs are enabled on the chart.</param>
		/// <param name="tooltipText">Specifies the text that appears in the tool tip window of image mapped regions. Must be enabled on the chart.</param>
		/// <param name="customText">Specifies an extra string to embed in the visual object's image map entry. Must be enabled on the chart.</param>
		public void WriteImageMapRect(HtmlTextWriter output, Rectangle rect, String url,  String tooltipText, String customText)
		{
			// Only the URL and tooltip are attribute-encoded. customText is inserted as given, so
			// callers must supply valid markup.
			url = System.Web.HttpUtility.HtmlAttributeEncode(url);
			tooltipText = System.Web.HttpUtility.HtmlAttributeEncode(tooltipText);
			Point p1 = new Point(rect.Location.X,                 rect.Location.Y);
			// COORDS for a rectangle are left, top, right, bottom. For example, a 10,20 rect of 30
			// by 40 gives "10,20 40,60".
			Point p2 = new Point(rect.Location.X + rect.Size.Width, rect.Location.Y + rect.Size.Height);
			StringBuilder sb = new StringBuilder();
		
			String parms = sb.AppendFormat("{0},{1} {2},{3}", p1.X, p1.Y, p2.X, p2.Y ).ToString();
			sb.Length = 0;
			// An empty URL produces an area with no HREF. A null URL would already have passed
			// through the encoder above.
			if(url.Length == 0)
				sb.AppendFormat( imageMapFormatter, "RECT", parms, tooltipText, customText); 
			else
				sb.AppendFormat( imageMapUrlFormatter, "RECT", parms, url, tooltipText, customText); 

			output.Write(output.NewLine);
			output.Write(sb.ToString());
        }

		/// <summary>
		/// Writes out a specifec rectange to an ImageMap association file and returns the string.
        /// </summary>
		/// <param name="grid">The grid object that represents the location and size of this visual on the chart.</param>
		/// <param name="rect">The rectangle to write as a region entry.</param>
		/// <param name="url">Specifies the URL to load when this object is clicked on. Must be valid when URLs are enabled on the chart.</param>
		/// <param name="tooltipText">Specifies the text that appears in the tool tip window of image mapped regions. Must be enabled on the chart.</param>
		/// <param name="customText">Specifies an extra string to embed in the visual object's image map entry. Must be enabled on the chart.</param>
		public string WriteImageMapRectString(Grid grid, Rectangle rect, String url,  String tooltipText, String customText)
		{
			rect.Location = grid.GridToChartCoords( rect.Location);
			return WriteImageMapRectString(rect, url, tooltipText, customText);
		}

		/// <summary>
		/// Writes out a specifec rectange to an ImageMap association file and returns the string.
        /// </summary>
		/// <param name="rect">The rectangle to write as a region entry to the HtmlTextWriter.</param>
		/// <param name="url">Specifies the URL to load when this object is clicked on. Must be valid when URLs are enabled on the chart.</param>
		/// <param name="tooltipText">Specifies the text that appears in the tool tip window of image mapped regions. Must be enabled on the chart.</param>
		/// <param name="customText">Specifies an extra string to embed in the visual object's image map entry. Must be enabled on the chart.</param>
		public string WriteImageMapRectString(Rectangle rect, String url,  String tooltipText, String customText)
		{
			url = System.Web.HttpUtility.HtmlAttributeEncode(url);
			tooltipText = System.Web.HttpUtility.HtmlAttributeEncode(tooltipText);
			String ret = "";
		
			Point p1 = new Point(rect.Location.X,                 rect.Location.Y);
			Point p2 = new Point(rect.Location.X + rect.Size.Width, rect.Location.Y + rect.Size.Height);
			StringBuilder sb  = new StringBuilder();
		
			String parms = sb.AppendFormat("{0},{1} {2},{3}", p1.X, p1.Y, p2.X, p2.Y ).ToString();
			sb.Length = 0;
			if(url.Length == 0)
				sb.AppendFormat( imageMapFormatter, "RECT", parms, tooltipText, customText); 
			else
				sb.AppendFormat( imageMapUrlFormatter, "RECT", parms, url, tooltipText, customText); 

			ret += Environment.NewLine;
			ret += sb.ToString();
			return ret;
		}

		/// <summary>
		/// Writes out a specifec circle to an ImageMap association file.
        /// </summary>
		/// <param name="grid">The grid object that represents the location and size of this visual on the chart.</param>
		/// <param name="output">The HtmlTextWriter that will receive the entries to create an ImageMap association.</param>
		/// <param name="rect">The rectangle whose maximum dimension will specify the bounding box of the circle to write as a region entry to the HtmlTextWriter.</param>
		/// <param name="url">Specifies the URL to load when this object is clicked on. Must be valid when URLs are enabled on the chart.</param>
		/// <param name="tooltipText">Specifies the text that appears in the tool tip window of image mapped regions. Must be enabled on the chart.</param>
		/// <param name="customText">Specifies an extra string to embed in the visual object's image map entry. Must be enabled on the chart.</param>
		public void WriteImageMapCircle(Grid grid, HtmlTextWriter output, Rectangle rect, String url, String tooltipText, String customText)
		{
			rect.Location = grid.GridToChartCoords( rect.Location);
			WriteImageMapCircle(output, rect, url, tooltipText, customText);
		}
		/// <summary>
		/// Writes out a specifec circle to an ImageMap association file.
        /// </summary>
		/// <param name="output">The HtmlTextWriter that will receive the entries to create an ImageMap association.</param>
		/// <param name="rect">The rectangle whose maximum dimension will specify the bounding box of the circle to write as a region entry to the HtmlTextWriter.</param>
		/// <param name="url">Specifies the URL to load when this object is clicked on. Must be valid when URLs are enabled on the chart.</param>
		/// <param name="tooltipText">Specifies the text that appears in the tool tip window of image mapped regions. Must be enabled on the chart.</param>
		/// <param name="customText">Specifies an extra string to embed in the visual object's image map entry. Must be enabled on the chart.</param>
		public void WriteImageMapCircle(HtmlTextWriter output, Rectangle rect, String url, String tooltipText, String customText)
		{
			url = System.Web.HttpUtility.HtmlAttributeEncode(url);
			tooltipText = System.Web.HttpUtility.HtmlAttributeEncode(tooltipText);
			Point p1 = new Point(rect.Location.X + rect.Size.Width / 2, rect.Location.Y + rect.Size.Height / 2);
			// Writes CIRCLE coordinates as the centre of the rectangle and half its larger
			// dimension as the radius.
			int radius = Math.Max(rect.Size.Width, rect.Size.Height) / 2;
			StringBuilder sb = new StringBuilder();
		
			String parms = sb.AppendFormat("{0},{1},{2}", p1.X, p1.Y, radius ).ToString();
			sb.Length = 0;
			if(url.Length == 0)
				sb.AppendFormat( imageMapFormatter, "CIRCLE", parms, tooltipText, customText); 
			else
				sb.AppendFormat( imageMapUrlFormatter, "CIRCLE", parms, url, tooltipText, customText); 

			output.Write(output.NewLine);
			output.Write(sb.ToString());
		}

		/// <summary>
		/// Writes out a specifec polygon to an ImageMap association file.
        /// </summary>
		/// <param name="grid">The grid object that represents the location and size of this visual on the chart.</param>
		/// <param name="output">The HtmlTextWriter that will receive the entries to create an ImageMap association.</param>
		/// <param name="pts">The array of points to write as a region entry to the HtmlTextWriter.</param>
		/// <param name="url">Specifies the URL to load when this object is clicked on. Must be valid when URLs are enabled on the chart.</param>
		/// <param name="tooltipText">Specifies the text that appears in the tool tip window of image mapped regions. Must be enabled on the chart.</param>
		/// <param name="customText">Specifies an extra string to embed in the visual object's image map entry. Must be enabled on the chart.</param>
		public void WriteImageMapPoly(Grid grid, HtmlTextWriter	output, PointF[] pts, String url, String tooltipText, String customText)
		{
			// Copies into a new array so the caller's points stay in grid coordinates.
			PointF[] ptsF = new PointF[pts.Length];
			int i = 0;
			foreach(PointF p in pts)
			{
				ptsF[i] = grid.GridToChartCoords(p);
				++i;
			}
			WriteImageMapPoly(output, ptsF, url, tooltipText, customText);
		}

		/// <summary>
		/// Writes out a specifec polygon to an ImageMap association file.
        /// </summary>
		/// <param name="output">The HtmlTextWriter that will receive the entries to create an ImageMap association.</param>
		/// <param name="pts">The array of points to write as a region entry to the HtmlTextWriter.</param>
		/// <param name="url">Specifies the URL to load when this object is clicked on. Must be valid when URLs are enabled on the chart.</param>
		/// <param name="tooltipText">Specifies the text that appears in the tool tip window of image mapped regions. Must be enabled on the chart.</param>
		/// <param name="customText">Specifies an extra string to embed in the visual object's image map entry. Must be enabled on the chart.</param>
		public void WriteImageMapPoly(HtmlTextWriter output, PointF[] pts,  String url,String tooltipText, String customText)
		{
			url = System.Web.HttpUtility.HtmlAttributeEncode(url);
			tooltipText = System.Web.HttpUtility.HtmlAttributeEncode(tooltipText);
			StringBuilder sb = new StringBuilder();

			foreach(PointF p in pts)
			{
				// Coordinates are truncated toward zero, not rounded, and each pair is followed by
				// a space.
				sb.AppendFormat("{0},{1} ", (int)p.X, (int)p.Y );
			}

			String parms = sb.ToString();
			sb.Length = 0;
			if(url.Length == 0)
				sb.AppendFormat( imageMapFormatter,"POLY", parms, tooltipText, customText); 
			else
				sb.AppendFormat( imageMapUrlFormatter,"POLY", parms, url, tooltipText, customText); 

			output.Write(output.NewLine);
			output.Write(sb.ToString());
		}

		/// <summary>
		/// returns this object as an XML string.
        /// </summary>
		public override string ToString()
		{
			string ret = "<VisualObject> <" ; 
			ret += "Location=\"" + Location+ "\">";
			ret += "Size=\"" + Size+ "\">";
			ret += "/> </VisualObject>";
			return ret;
		}

		/// <summary>
		/// Serializes this object to an Xml element.
        /// </summary>
		/// <param name="writer">The XmlWriter where this object will be serialized.</param>
		/// <param name="flags">The flags that controll the serialization.</param>
		protected override void SerializeToElement(System.Xml.XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{				
				// Element order here must match the read order in SerializeFromElement exactly,
				// because ReadElementString consumes the elements in sequence.
				writer.WriteElementString("isMovable", IsMovable.ToString());
				writer.WriteElementString("isResizable", IsResizable.ToString());
				writer.WriteElementString("isSelectable", IsSelectable.ToString());

				writer.WriteElementString("xLocation", Location.X.ToString());
				writer.WriteElementString("yLocation", Location.Y.ToString());

				writer.WriteElementString("width", Size.Width.ToString());
				writer.WriteElementString("height", Size.Height.ToString());
			}
			catch(Exception ex)
			{
				// Writer failures are discarded, so a partial element can be left without notice.
				ex.ToString();
			}
		}


		/// <summary>
		/// Deserializes the Xml element and places the property settings in the
		/// reader into this VisualObject.
        /// </summary>
		/// <param name="reader">The XmlReader holding the serialized object.</param>
		/// <param name="flags">The flags that controll the serialization.</param>
		protected override void SerializeFromElement( System.Xml.XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				
				// Reads must follow the written order. On a failure the remaining values keep
				// their previous settings.
				this.IsMovable  = System.Convert.ToBoolean(reader.ReadElementString("isMovable") );
				this.IsResizable = System.Convert.ToBoolean(reader.ReadElementString("isResizable") );
				this.IsSelectable  = System.Convert.ToBoolean(reader.ReadElementString("isSelectable") );
	
				int x = System.Convert.ToInt32(reader.ReadElementString("xLocation") );
				int y = System.Convert.ToInt32(reader.ReadElementString("yLocation") );
				// Assigning through the properties fires change events and recalculates the
				// handles for each restored value.
				this.Location = new Point(x,y);

				int width = System.Convert.ToInt32(reader.ReadElementString("width") );
				int height = System.Convert.ToInt32(reader.ReadElementString("height") );
				this.Size = new Size(width, height);
			}
			catch(Exception ex)
			{
				ex.ToString();
			}
		}

		/// <summary>
		/// Primative On Paint method. Does nothing at this level; derived classes
		/// override it to draw themselves.
        /// </summary>
		public virtual void Paint(PaintEventArgs e)
		{
		}

		/// <summary>
		/// Primative On Paint method. Typically caled from derived classes
		/// to handle drawing a selection, if the object is selected.
        /// </summary>
		public virtual void PaintSelectionGraphics(PaintEventArgs e)
		{
			Graphics g = e.Graphics;
			using(Brush brush  = new System.Drawing.Drawing2D.HatchBrush( System.Drawing.Drawing2D.HatchStyle.BackwardDiagonal, Color.Black, Color.Transparent))
			{

				using(Pen p = new Pen(brush,iSelectionWidth))
				{
					g.DrawRectangle(p, Location.X, Location.Y, Size.Width, Size.Height);
				}
			}

			// Handles are drawn only for resizable objects. Grid objects turn resizing off in
			// their constructor.
			if( this.IsResizable)
                    sizeHandles.Paint(g, e);
		}

		/// <summary>
		/// Determines if the specified point is contained in this object.
		/// </summary>
		/// <param name="p">The point to check for containment.-</param>
		/// <returns>True if the point is in the object.</returns>
		public virtual bool IsPointInObject(Point p)
		{
            Rectangle rect = new Rectangle(Location, Size);

			return rect.Contains(p);
		}

		/// <summary>
		/// Determines if the specified point is contained in this object.
		/// </summary>
		/// <param name="p">The point to check for containment.</param>
		/// <param name="chartArgs">The chart mouse event args associated with the check.</param>
		/// <returns>True if the point is in the object.</returns>
		public virtual bool IsPointInObject(Point p, ChartMouseEventArgs chartArgs)
		{
			Rectangle rect = new Rectangle(Location, Size);

            bool b = false;
            if ( rect.Contains(p))
			{
				b = true;
			}
            return b;
		}

		/// <summary>
		/// Determines if the specified point is contained in this object.
		/// </summary>
		/// <param name="p">The point to check for containment.-</param>
		/// <returns>True if the point is in the object.</returns>
		public virtual bool IsPointInObject(Point p, MarkerMouseEventArgs markerArgs)
		{
			Rectangle rect = new Rectangle(Location, Size);

            bool b = false;
            if ( rect.Contains(p))
			{
				b = true;
			}
            return b;
		}

		/// <summary>
		/// Determines if the specified point is contained in a sizing handle.
		/// </summary>
		/// <param name="p">The point to check for containment.-</param>
		/// <returns>True is the point is in the object.</returns>
		public virtual SizeHandle IsPointInSizingHandle(Point p)
		{
			// sizeHandles is set in the constructor, so null occurs only if a derived class clears
			// it.
			if(sizeHandles != null)
				return sizeHandles.IsPointInHandle(p);

			return SizeHandle.None;

		}


		/// <summary>
		/// Lets the object know the user did something with the mouse, so the 
        /// object can do something about it.
		/// Called only if this object is selected.
		/// </summary>
		/// <param name="e">The mouse event args associated with the mouse action.</param>
		/// <param name="p">The Point the mouse was at when the event occurred.</param>
		public virtual bool WantsMouseEvent(MouseEventArgs e, Point p)
		{
			bool ret = false;

            return ret;
		}

		/// <summary>
		/// determine if this object should be selected 
		/// </summary>
		public virtual bool SelectObject(MouseEventArgs e, Point p)
		{            
			// Selection is recomputed on every call, so a click outside the object deselects it.
			IsSelected = false;
			if(IsPointInObject(p))
			{
				IsSelected = true;
			}

			return IsSelected;
		}

		/// <summary>
		/// un-select this object
		/// </summary>
		public virtual void UnselectObject()
		{
			IsSelected = false;
		}
		

		/// <summary>
		/// Called after this objects size has been changed by handles. Can be overridden.
		/// </summary>
		protected virtual void PostHandleSizeChanged()
		{            
		}

		/// <summary>
		/// Called when the user is creating an ImageMap file for a chart. This method should write
		/// the information that defines a region on the chart, likely by calling
		/// methods from VisualObject.
		/// </summary>
		public virtual void WriteImageMapInfo(HtmlTextWriter output)
		{
		}
		
		/// <summary>
		/// Called when the user is creating an ImageMap file for a chart. This method should write
		/// the string information that defines a region on the chart, likely by calling
		/// methods from VisualObject.
		/// </summary>
		public virtual string WriteImageMapString()
		{
			String ret = "";
			return ret;
		}

        /// <summary>
        /// Resizes and repositions a visual object proportionally.
        /// </summary>
        public void ResizeAndRepositionProportionally( 
            Size oldSize, Size newSize)
        {
            int iMinLimit = 1;
            // An old width or height of zero gives an infinite or NaN ratio, and the cast to int
            // then yields an undefined result.
            float fXRatio = (float)newSize.Width / (float)oldSize.Width;
            float fYRatio = (float)newSize.Height / (float)oldSize.Height;

            // Scales the position by the same ratios as the size. For example, going from 400 wide
            // to 800 wide moves X 50 to 100.
            Location = new Point(
                (int)Math.Round( (double)(Location.X * fXRatio)),
                (int)Math.Round( (double)(Location.Y * fYRatio)));
            // The clamp writes the backing field directly, after the setter has already fired its
            // events and placed the handles. So a clamped value is not reflected in the handles or
            // the repaint.
            if(location.X < iMinLimit) location.X = iMinLimit;
            if(location.Y < iMinLimit) location.Y = iMinLimit;

            Size = new Size(
                (int)Math.Round( (double)(Size.Width * fXRatio)),
                (int)Math.Round( (double)(Size.Height * fYRatio )));
            // Writes the backing field after the setter, like the location clamp, so handles and
            // invalidation use the unclamped size.
            if( size.Width < iMinLimit) size.Width = iMinLimit;
            if( size.Height < iMinLimit) size.Height = iMinLimit;
        }
    }
	#endregion VisualObject

	#region VisualGridObject
	/// <summary>
	/// For objects that are to be placed on the charting grid. That is to say
	/// grid lines, axes, tick marks. Most chart decorations. 
    /// </summary>
    public class VisualGridObject : VisualObject
	{
		/// <summary>
		/// The default constructor. Makes the grid-snapped object fixed, because they should
		/// really not be capable of being change in the presence of snapping.
        /// </summary>
		public VisualGridObject()
		{
			// Grid objects cannot be moved or resized, because they are placed by snapping to the
			// chart grid.
			IsMovable = false;
			IsResizable = false;
		}
	}
	#endregion VisualGridObject

    #region AxisVisualBase
	/// <summary>
	/// AxisVisualBase is the class that represents the visual "stuff" associated with
    /// a particular axis-object. Places where it differs from AxisBase are only those,
    /// which have to do with display (i.e., tickmarks or mapping chart coordinates to screen).
	/// An axis, in addition to its attributes also has a context menu and specifices how it 
    /// will draw itself.
	/// Mainly used on the Chart-to-Grpahics level. 
    /// </summary>
    public class AxisVisualBase : VisualGridObject
	{
		internal AxisBase axis = null;

		/// <summary>
		/// The standard constructor
        /// </summary>
        /// <param name="axis">The axis whose visual aspects this object represents.</param>
		public AxisVisualBase(AxisBase axis)
		{
			this.axis = axis;
		}
    }
	#endregion AxisVisualBase

    #region AxisVisual2DAngular

	/// <summary>
	/// AxisVisual2DAngular Defines the visual aspects of the AxisAngular class in 2-d space.
	/// </summary>
	public class AxisVisual2DAngular : AxisVisualBase
	{
		internal System.Drawing.Region hitTestRegion;
		internal Rectangle axisRect;
		internal Point centerPoint;

		/// <summary>
		/// The ring drawn in axisRect, hit-tested within hitTestRegion.
		/// </summary>
		public AxisVisual2DAngular(AxisBase axis, Rectangle axisRect, System.Drawing.Region hitTestRegion) : base(axis)
		{
			this.axisRect = axisRect;
			this.hitTestRegion = hitTestRegion;
			this.centerPoint = new Point(axisRect.X + axisRect.Width / 2, axisRect.Y + axisRect.Height / 2);
		}

		/// <summary>
		/// Draws the circular axis and, unless ticks are turned off, its tick marks.
		/// </summary>
		/// <param name="e">The paint event args.</param>
		public override void Paint(PaintEventArgs e)
		{
			try
			{
                Graphics g = e.Graphics;
                // The base Paint does nothing, so the ring and ticks are this object's whole
                // drawing.
                base.Paint(e);	
                using( Pen pen = new Pen(axis.Color,(float)axis.LineWidth))
                {
				    g.DrawEllipse(pen, axisRect); 		

                    // The ring is always drawn. Tick marks and labels are skipped only when
                    // TickMode is Off.
                    if(TickMode.Off != ((AxisAngular)axis).TickMode)
				        DrawTickMarks(e, pen);    	
                }
			}
			catch(System.Exception ex)
			{
				// Drawing errors are discarded so one bad axis does not stop the rest of the chart
				// from painting.
				ex.ToString();
			}
		}

		/// <summary>
		/// Draws the major and minor tick marks and the tick labels around the axis.
        /// </summary>
		/// <param name="e">The paint event args.</param>
		/// <param name="pen">The pen used to draw the tick marks.</param>
		protected void DrawTickMarks(PaintEventArgs e, Pen pen)
		{
			try
			{
				Graphics g = e.Graphics;

				double dInterval = ((AxisAngular)axis).GetTickIntervalSpan();
                // A zero interval would never advance dCurTickValue, so the loop below would never
                // end.
                if( 0 == dInterval)
                {
                    return;
                }

				// this object doesn't copy it's min and max values
				// from ScaleDimensionDegree, rather it gets them
				// directly when it needs it.
                float fAxisMin = (float)((AxisAngular)axis).GetActiveMinValue();
				float fAxisMax = (float)((AxisAngular)axis).GetActiveMaxValue();
                
				float fPeriod = ((AxisAngular)axis).DegreesPerRevolution;

				TickDrawStyle tickDrawStyle = ((AxisAngular)axis).TickDrawStyle;
				int numMinorTicks = ((AxisAngular)axis).MinorTicks;

				float tickSize = ((AxisAngular)axis).TickSize;
				float fMinorTickIntervalSpan = 0;
				float fHalfTickSize = tickSize/2;
				double dCurTickValue = 0;

				// Caps the tick count per span at 500. When more than 500 major ticks would fit
				// between min and max, the interval is reset to a tenth of the span, so a span of
				// 360 gets ticks every 36 instead of thousands of draw calls.
				long checkForZeroTicksPerRev = (long)((fAxisMax - fAxisMin)/dInterval);	// this just catches when ticks are set close to
				if(checkForZeroTicksPerRev > 500)										// the min max range. it's just to prevent hangs.
				{
					dInterval = (fAxisMax-fAxisMin)/10f;
				}				
    
				// Use this to determine first drawn tick.
				
				if(TickMode.OnStartAtMinValue == ((AxisAngular)axis).TickMode)
				{
					dCurTickValue = fAxisMin;
				}
				else
				{
					// Aligns the first tick to a multiple of the interval at or below min. For
					// example, min 25 with interval 10 gives remainder 5 and a start of 20. That
					// start is below min, so no major tick is drawn there, but its minor ticks
					// still fall between 20 and 30.
					double modCheck = 0;
					modCheck = System.Math.IEEERemainder((double)fAxisMin, (double)dInterval);
					if(0 == modCheck)
					{
						dCurTickValue = (double)fAxisMin;
					}
					else
					{
						// IEEERemainder rounds to the nearest multiple, so the remainder can be
						// negative. For min 28 and interval 10 it is -2, giving 30, which is above
						// min. The next check then steps back to 20.
						dCurTickValue = fAxisMin - (float)modCheck;
						if(dCurTickValue > fAxisMin) 
							dCurTickValue -= dInterval;;
					}
				}

				if(numMinorTicks != 0)
				{
					// The minor spacing is read from the axis again rather than from dInterval, so
					// it ignores the 500-tick cap above. After that cap applies, minor ticks use
					// the original span.
					fMinorTickIntervalSpan = (float)((AxisAngular)axis).GetTickIntervalSpan()/(numMinorTicks + 1);
				}

				PointF p1 = new PointF();
				PointF p2;
				PointF labelPoint;

				bool bStopNow = false;
				// The loop ends on either max or one revolution past min, whichever comes first.
				// If dInterval is negative, neither test is reached.
				while(dCurTickValue <= fAxisMax && bStopNow == false)
				{
					if(dCurTickValue >= fAxisMin)
					{
						// Inside and On start the tick inward by tickSize. Outside starts it on
						// the ring.
						if(TickDrawStyle.InsideAxis == tickDrawStyle || TickDrawStyle.OnAxis == tickDrawStyle)
							p1 = ((AxisAngular)axis).TransformPointOnAxis(dCurTickValue, -1f * tickSize);
						else
							p1 = ((AxisAngular)axis).TransformPointOnAxis(dCurTickValue, 0d);


						// Outside and On end the tick outward by tickSize. Inside ends it on the
						// ring, so On spans twice tickSize.
						if(TickDrawStyle.OutsideAxis == tickDrawStyle || TickDrawStyle.OnAxis == tickDrawStyle)
							p2 = ((AxisAngular)axis).TransformPointOnAxis(dCurTickValue,  tickSize);
						else
							p2 = ((AxisAngular)axis).TransformPointOnAxis(dCurTickValue,  0d);
					
                        g.DrawLine(pen, p1, p2);
                    
						// here's where we draw tick mark labels.
						String label = ((AxisAngular)axis).GetLabel( dCurTickValue);
						// Labels sit outside the ring by LabelOffset plus the full tick length,
						// whatever the draw style.
						labelPoint = ((AxisAngular)axis).TransformPointOnAxis(dCurTickValue, axis.LabelOffset + tickSize);
						// Rounds to the nearest pixel before comparing with the centre, so labels
						// that are almost straight above or beside the centre still count as on
						// the axis line.
						System.Drawing.Point lp = new Point((int)(labelPoint.X + 0.5), (int)(labelPoint.Y+0.5));

						// Each branch chooses an alignment that pushes the label away from the
						// centre on the side where it sits. Because the alignment is written into
						// the shared axis LabelProperties, it must be set for every label before
						// it is drawn.
						if(lp.X == centerPoint.X)
						{
							if(lp.Y < centerPoint.Y)
							{
								axis.LabelProperties.HorizontalAlignment =  StringAlignment.Center;
									axis.LabelProperties.VerticalAlignment   = StringAlignment.Far;
							}
							else if(lp.Y > centerPoint.Y)
							{
								axis.LabelProperties.HorizontalAlignment =  StringAlignment.Center;
								axis.LabelProperties.VerticalAlignment   = StringAlignment.Near;
							}
							else // lp.Y == centerPoint.Y
							{
								axis.LabelProperties.HorizontalAlignment =  StringAlignment.Far;
								axis.LabelProperties.VerticalAlignment   = StringAlignment.Far;
							}
						}
						else if(lp.X > centerPoint.X)
						{
							if(lp.Y == centerPoint.Y)
							{
								axis.LabelProperties.HorizontalAlignment =  StringAlignment.Near;
								axis.LabelProperties.VerticalAlignment   = StringAlignment.Center;
							}
							else if(lp.Y < centerPoint.Y)
							{
								axis.LabelProperties.HorizontalAlignment =  StringAlignment.Near;
								axis.LabelProperties.VerticalAlignment   = StringAlignment.Far;
							}
							else // lp.Y > centerPoint.Y
							{
								axis.LabelProperties.HorizontalAlignment =  StringAlignment.Near;
								axis.LabelProperties.VerticalAlignment   = StringAlignment.Near;
							}
						}
						else // lp.X < centerPoint.X
						{
							if(lp.Y == centerPoint.Y)
							{
								axis.LabelProperties.HorizontalAlignment =  StringAlignment.Far;
								axis.LabelProperties.VerticalAlignment   = StringAlignment.Center;
							}
							else if(lp.Y < centerPoint.Y)
							{
								axis.LabelProperties.HorizontalAlignment =  StringAlignment.Far;
								axis.LabelProperties.VerticalAlignment   = StringAlignment.Far;
							}
							else // lp.Y > centerPoint.Y
							{
								axis.LabelProperties.HorizontalAlignment =  StringAlignment.Far;
								axis.LabelProperties.VerticalAlignment   = StringAlignment.Near;
							}
						}

						axis.LabelProperties.DrawString(e, label, labelPoint);
					}

					// Minor ticks are drawn for every major step, including the aligned step below
					// min. They are not checked against min or max, so the last major tick's minor
					// ticks can extend past max.
					for(int iTickIdx=1; iTickIdx<=numMinorTicks; iTickIdx++)
					{
						float minorTickVal = (float)dCurTickValue + fMinorTickIntervalSpan * (float)iTickIdx;
						if(TickDrawStyle.InsideAxis == tickDrawStyle || TickDrawStyle.OnAxis == tickDrawStyle)
							p1 = ((AxisAngular)axis).TransformPointOnAxis(minorTickVal, -1f * fHalfTickSize);
						else
							p1 = ((AxisAngular)axis).TransformPointOnAxis(minorTickVal, 0d);

						if(TickDrawStyle.OutsideAxis == tickDrawStyle || TickDrawStyle.OnAxis == tickDrawStyle)
							p2 = ((AxisAngular)axis).TransformPointOnAxis(minorTickVal,  fHalfTickSize);
						else
							p2 = ((AxisAngular)axis).TransformPointOnAxis(minorTickVal, 0d);

                        g.DrawLine(pen, p1, p2);
					}

					dCurTickValue += dInterval;
					// Stops after one full revolution even if the max lies further out. With min 0
					// and a period of 360, a tick at 360 is not drawn, because it would land on
					// the tick already drawn at 0.
					if(dCurTickValue >= (fAxisMin + fPeriod))
					{
						bStopNow = true;
					}
				}	
			}
			catch(Exception ex)
			{
				ex.ToString();
			}
		}
	}


    #endregion AxisVisual2DAngular
}
