using System;
using System.Drawing;
using System.Xml;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Web.UI;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The base class for all visible objects.
	/// </summary>
	/// 
	[CLSCompliant(true)]
	[Browsable(true)]
	public class VisualChartObject : VisualObject
	{
		/// <summary>
		/// Specifies the visual objects Background property.
		/// </summary>
		///
		private Background propBackground;

		[
		Category("Background"),
		Description("Expand to see background properties."),
		MergableProperty(false),
		NotifyParentPropertyAttribute(true),
		ReadOnly(true),
		Browsable(true),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
		]
		public Background Background
		{
			get { return propBackground; }
		}
			
		/// <summary>
		/// Specifies the visual objects Border property.
		/// </summary>
		///
		private Border propBorder;

		[
		Category("Border"),
		Description("Expand to see border properties."),
		NotifyParentPropertyAttribute(true),
		Browsable(true),
		ReadOnly(true),
		PersistenceMode(PersistenceMode.InnerProperty),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)		
		]
		public Border Border
		{
			get { return propBorder; }
		}

		[
		NotifyParentPropertyAttribute(true),
		Browsable(true),
		Description("Specifies whether the object is visible or not."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)
		]
		public override bool IsVisible
		{
			get 
			{
				return base.IsVisible;
			}
			set 
			{
				base.IsVisible = value ;
				FireChangedEvent();
			}
		}

		/// <summary>
		/// The constructor.
		/// </summary>
		///
		public VisualChartObject()
		{
			// Create the two subobjects
			propBackground = new Background();
			// Changes in either sub-object come back through PropertyChangedHandler, which fills
			// in an invalidation rectangle when none was given.
			propBorder = new Border();

			// Install handlers for these objects.
			propBackground.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);
			propBorder.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);
		}

		/// <summary>
		/// The destructor.
		/// </summary>
		///
		~VisualChartObject()
		{
			// Remove handlers for these objects.
			propBackground.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);
			propBorder.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);
		}

		/// <summary>
		/// Override to inflate the invalid rect if it is not sent in.
		/// </summary>
		///
		protected override void PropertyChangedHandler(object sender, PropertyEventArgs e)
		{
			// Set the invalidated rectangle here.
			if ( (e.InvalidateRect.X == 0) && (e.InvalidateRect.Y == 0) && 
				(e.InvalidateRect.Width == 0) && (e.InvalidateRect.Height == 0) ) 
			{
				// An all-zero rectangle means the sender gave none, so the object's bounds grown
				// by the border extent are used instead.
				Rectangle outerRect = Rectangle;
				if (propBorder != null)
				{
					int extent = 0;
					extent = propBorder.GetBorderExtent();
					outerRect.Inflate(extent, extent);
				}

				e.InvalidateRect = outerRect;
			}

			FirePropertyChangedEvent(e);
		}

		protected override void FireChangedEventWithRect() 
		{
			Rectangle outerRect = Rectangle;
			if (propBorder != null)
			{
				int extent = 0;
				extent = propBorder.GetBorderExtent();
				outerRect.Inflate(extent, extent);
			}

			if (IsSelected) 
			{
				// When selected, the area grows by 5 more pixels, presumably for size handles
				// drawn outside the bounds.
				outerRect.Inflate(5, 5);
				FireChangedEvent(outerRect);
			}
			else 
			{
				FireChangedEvent(outerRect);
			}
		}

		/// <summary>
		/// Paint the visual object. 
		/// </summary>
		/// 
		/// <param name="e">
		/// An argument containing the event data.
		/// </param>
		/// 
		public override void Paint(PaintEventArgs e)
		{
			if (IsVisible)
			{
				System.Drawing.Drawing2D.SmoothingMode sm = e.Graphics.SmoothingMode;
				e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;

				Background.FillRect(e, Location, Size);

				Border.Paint(e, Location, Size);

				e.Graphics.SmoothingMode = sm;
			}
		}

		public System.Windows.Forms.Cursor GetCursor(Point p)
		{
			Cursor cursor = null;
			if (this.IsSelected) 
			{
				Rectangle rect = new Rectangle(Location, Size);
				if (rect.Contains(p)) 
				{
					// A null result from sizeHandles means no size-handle hot spot was hit; the
					// method returns null when the object is not selected or the point is outside
					// it.
					cursor = sizeHandles.GetCursor(p);
					if (cursor == null) 
					{
						// The graphical object wasn't a hot spot for any size handle
						//  and is instead a drag handle, so use a hand cursor.
						cursor = Cursors.Hand;
					}
				}
			}
			return cursor;
		}

		public virtual void ResizeBegin(SizeHandle s) {}

		public virtual void Resize(Point p) {}

		public virtual void ResizeEnd(Point p) {}

		public virtual void DragBegin(Point p) {}

		public virtual void Drag(Point p) {}

		public virtual void DragEnd(Point p) {}


		public bool ShouldSwapWidthHeight(float fRotation)
		{
			bool bSwap = false;
			
			// normalize
			fRotation %= 360.0f;
			// The % operator keeps the sign, so -30 becomes -30 and then 330 here.
			if ( 0 > fRotation )
			{
				fRotation = 360.0f + fRotation;
			}

			// swaps happens in the range of 45<X<135, 225<X<315
			if ((45.0f < fRotation && 135.0f > fRotation)
				|| (225.0f < fRotation && 315.0f > fRotation))
			{
				bSwap = true;
			}
			return bSwap;
		}

		public float GenerateFontSizeForRect(Graphics g, Rectangle rect, Font font, string text)
		{
			int iMinFontSize = 2;
			float fFontSize = font.Size;

			// there's a bug with trying to create a 0 size font
			if ( fFontSize < iMinFontSize )
			{
				fFontSize = iMinFontSize;
			}
			Font tmpFont = new Font(font.FontFamily, fFontSize, font.Style, GraphicsUnit.Pixel, font.GdiCharSet, font.GdiVerticalFont);
			SizeF textSize = g.MeasureString(text, tmpFont);

			// increase the font in increments of 1, till it's too large
			// the loss of accuracy here saves us precious time
			if (textSize.Width < rect.Width)
			{
				// Stops once the text reaches the width or the size passes the rect height. The
				// decrement after the loop steps back to the last size that fit, so the result can
				// fall one below a size that fit.
				while (textSize.Width < rect.Width && fFontSize <= rect.Height)
				{
					fFontSize++;
					tmpFont.Dispose();
					tmpFont = new Font(font.FontFamily, fFontSize, font.Style, GraphicsUnit.Pixel, font.GdiCharSet, font.GdiVerticalFont);
					textSize = g.MeasureString(text, tmpFont);
				}
				fFontSize--;
			}
			// decrease the font till it it fits within width
			else
			{
				// Shrinks one pixel at a time but never goes below 2; very long text can still
				// overflow at size 2.
				while (textSize.Width > rect.Width && fFontSize > iMinFontSize)
				{
					fFontSize--;
					tmpFont.Dispose();
					tmpFont = new Font(font.FontFamily, fFontSize, font.Style, GraphicsUnit.Pixel, font.GdiCharSet, font.GdiVerticalFont);
					textSize = g.MeasureString(text, tmpFont);
				}
			}

			// get rid of this font object
			tmpFont.Dispose();

			// validate the font size
			if ( fFontSize > rect.Height )
			{
				fFontSize = rect.Height;
			}
			// meed to be careful with small fonts
			if ( fFontSize < iMinFontSize )
			{
				fFontSize = iMinFontSize;
			}

			return fFontSize;
		}

		protected override void SerializeToElement(XmlTextWriter writer, 
			TemplateFlags flags)
		{

			try
			{
				// The base class's elements come first; SerializeFromElement must read them in the
				// same order.
				base.SerializeToElement(writer, flags);

				// Write the visible element.
				writer.WriteElementString("isVisible", IsVisible.ToString());

				// Serialize the subobjects themselves.
				Background.SerializeToTemplate(writer, flags, "background");

				Border.SerializeToTemplate(writer, flags, "border");

				// All elements are written in a fixed order because reading uses ReadElementString
				// in sequence.
				writer.WriteElementString("imageMapUrl", ImageMapUrl);
			}
			catch(Exception)
			{
			}
		}

		protected override void SerializeFromElement(XmlTextReader reader, 
			TemplateFlags flags)
		{		
			try
			{
				base.SerializeFromElement(reader, flags);

				// Read the visible element.
				IsVisible = Convert.ToBoolean(reader.ReadElementString("isVisible"));

				// Restore the subobjects themselves.
				Background.SerializeFromTemplate(reader, flags, "background");

				Border.SerializeFromTemplate(reader, flags, "border");

				// An exception part way through leaves the fields restored so far in place and is
				// passed on to the caller.
				ImageMapUrl = reader.ReadElementString("imageMapUrl");
			}
			catch(Exception)
			{
				throw;
			}
		}

		public override string ToString()
		{
			// Write out the header
			string strDefn = "<VisualChartObject> <";

			// Call base class.
			strDefn += base.ToString();

			// ImageMapUrl is inserted without escaping quotes.
			strDefn += "IsVisible=\"" + IsVisible.ToString() + "\" ";

			// Write out the background definition.
			strDefn += Background.ToString();
			strDefn += Border.ToString();

			strDefn += "ImageMapUrl=\"" + ImageMapUrl + "\" ";
			strDefn += "/> </VisualChartObject>";

			return strDefn;
		}

	}
}
