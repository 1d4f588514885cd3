/*
 * A movable text box drawn on the chart. It paints its text in its rectangle through a
 * TextPainter, and can refit the font size on every paint. It claims mouse hits inside its
 * rectangle and writes an image-map rectangle with its tooltip. It also saves its text, autosize
 * flag, position, size and text format to a template and loads them back in the same order.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Web.UI;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A free text box placed anywhere on the chart; the chart keeps them in its AnnotationList.
	/// With AutoSizeText the font size is fitted to the rectangle on every paint.
	/// </summary>
	[CLSCompliant(true)]
	public class Annotation : VisualChartObject
	{
		internal string propText = "Annotation";
		internal bool propAutoSizeText = false;
		internal string propTooltipText = "Annotation";
		internal TextPainter textPainter = new TextPainter();

		public Annotation()
		{
			textPainter.HorizontalAlignment = StringAlignment.Center;
			textPainter.VerticalAlignment = StringAlignment.Center;
			// Changes made to the painter, such as its font or alignment, reach this object's
			// PropertyChangedHandler.
			textPainter.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(this.PropertyChangedHandler);
			Location = new Point(10, 10);
			Size = new Size(200, 40);
		}

		[Category("Text"), Description("The text displayed.")]
		public string Text
		{
			get{return propText;}
			// Every set calls FireChangedEvent with the whole rectangle, even when the value does
			// not change.
			set{propText = value; FireChangedEvent(this.Rectangle);}
		}

		[Category("Text"), Description("Fits the font size to the rectangle.")]
		public bool AutoSizeText
		{
			get{return propAutoSizeText;}
			set{propAutoSizeText = value; FireChangedEvent(this.Rectangle);}
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content), PersistenceMode(PersistenceMode.InnerProperty), Category("Text")]
		public TextPainter TextFormat
		{
			get{return textPainter;}
		}

		public string TooltipText
		{
			get{return propTooltipText;}
			// Unlike Text, the tooltip fires no change event; only the image-map output reads it.
			set{propTooltipText = value;}
		}

		public override void Paint(PaintEventArgs e)
		{
			base.Paint(e);
			// Null text draws nothing, but empty text is still passed to the painter.
			if (IsVisible && propText != null)
			{
				if (propAutoSizeText)
				{
					Font font = textPainter.Font;
					float size = GenerateFontSizeForRect(e.Graphics, this.Rectangle, font, propText);
					// The fitted size, in pixels, replaces the painter's font. The fitted font
					// therefore stays in place after AutoSizeText is turned off.
					textPainter.Font = new Font(font.FontFamily, size, font.Style, GraphicsUnit.Pixel);
				}
				textPainter.DrawString(e, propText, this.Rectangle);
			}
		}

		public override bool IsPointInObject(Point p, ChartMouseEventArgs chartArgs)
		{
			// On a hit, the args record this annotation and its runtime type, so handlers can tell
			// which object is under the mouse.
			bool intersects = base.IsPointInObject(p);
			if (intersects)
			{
				chartArgs.Sender = this;
				chartArgs.SenderType = this.GetType();
			}
			return intersects;
		}

		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
			WriteImageMapRect(output, this.Rectangle, this.ImageMapUrl, TooltipText, this.ImageMapExtraString);
		}

		public override string WriteImageMapString()
		{
			return WriteImageMapRectString(this.Rectangle, this.ImageMapUrl, TooltipText, this.ImageMapExtraString);
		}

		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				// The elements are written in a fixed order that SerializeFromElement reads back
				// in sequence: text, autoSizeText, x, y, width, height, then textFormat.
				base.SerializeToElement(writer, flags);
				writer.WriteElementString("text", Text);
				writer.WriteElementString("autoSizeText", AutoSizeText.ToString());
				writer.WriteElementString("x", Location.X.ToString());
				writer.WriteElementString("y", Location.Y.ToString());
				writer.WriteElementString("width", Size.Width.ToString());
				writer.WriteElementString("height", Size.Height.ToString());
				this.TextFormat.SerializeToTemplate(writer, flags, "textFormat");
			}
			catch(Exception){}
		}

		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				base.SerializeFromElement(reader, flags);
				// Loading goes through the Text and AutoSizeText setters, so each one fires its
				// change event.
				Text = reader.ReadElementString("text");
				AutoSizeText = Convert.ToBoolean(reader.ReadElementString("autoSizeText"));
				int x = Convert.ToInt32(reader.ReadElementString("x"));
				int y = Convert.ToInt32(reader.ReadElementString("y"));
				Location = new Point(x, y);
				int w = Convert.ToInt32(reader.ReadElementString("width"));
				int h = Convert.ToInt32(reader.ReadElementString("height"));
				Size = new Size(w, h);
				this.TextFormat.SerializeFromTemplate(reader, flags, "textFormat");
			}
			catch(Exception){}
		}
	}
}
