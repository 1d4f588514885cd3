using System;
using System.Xml;
using System.Drawing;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Globalization;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// PropertyObject provides a mechanism for events to flow back from 
	/// subordinate objects through the component hierarchy.
	/// </summary>
	///
	[CLSCompliant(true)]
	public class PropertyObject
	{
		/// <summary>
		/// The PropertyChangedEventHandler provides a mechanism for events to
		/// flow back from subordinate objects through the component hierarchy.
		/// </summary>
		///
		public delegate void PropertyChangedEventHandler(Object sender, PropertyEventArgs e);	

		/// <summary>
		/// Handlers of the PropertyChangedEvent.  They are invoked through
		/// FirePropertyChangedEvent whenever one of the properties changes.
		/// </summary>
		///
		private PropertyChangedEventHandler propertyChangedEvent;

		#region Serialize/Deserialize Methods


		/// <summary>
		/// PropertyObject Constructor
		/// </summary>
		/// 
        public PropertyObject()
        {
        }
        
		/// <summary>
		/// SerializeToTemplate provides a mechanism to serialize all of the properites of
		/// an object to an XML template.  Inherited objects should override the 
		/// SerializeToElement method to achieve custom serialization.
		/// </summary>
		///
		public void SerializeToTemplate( 
			XmlTextWriter writer, 
			TemplateFlags	flags,
			string elementName )
		{
			// The element name is supplied by the caller, so the same property object can be
			// written under different names, such as "gridLineProperties" and "labelProperties".
			writer.WriteStartElement(elementName);		
			SerializeToElement(writer, flags);
			writer.WriteEndElement();
  		}


		/// <summary>
		/// SerializeFromTemplate provides a mechanism to serialize all of the properites of
		/// an object from an XML template.  Inherited objects should override the 
		/// SerializeFromElement method to achieve custom serialization.
		/// </summary>
		///
		public void SerializeFromTemplate( 
			XmlTextReader reader, 
			TemplateFlags	flags,
			string elementName)
		{
			// Reading must consume exactly the children that SerializeToElement wrote, in the same
			// order, or ReadEndElement will fail on the wrong node.
			reader.ReadStartElement(elementName);		
			SerializeFromElement(reader, flags);
			reader.ReadEndElement();
		}


		/// <summary>
		/// SerializeToElement is a virtual method meant to be overriden by
		/// derived classes to provide custom serialization to an XML template
		/// </summary>
		///
		protected virtual void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
		}


		/// <summary>
		/// SerializeFromElement is a virtual method meant to be overriden by
		/// derived classes to provide custom serialization from an XML template
		/// </summary>
		///
		protected virtual void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
		}


		/// <summary>
		/// SerializeFontToTemplate serializes a font to an XML output stream.
		/// </summary>
		///
		public void SerializeFontToTemplate( 
			XmlTextWriter writer, 
			TemplateFlags flags,
			Font font)
		{
			// Any failure is swallowed, so a font that cannot be written leaves the output without
			// a font element and no error is reported.
			try
			{
				writer.WriteStartElement("font");
				
				writer.WriteElementString("fontFamilyName", font.FontFamily.Name.ToString());
				// The size is written with the invariant culture, and SerializeFontFromTemplate
				// reads it back with the invariant culture, falling back to the current culture
				// for templates written before.
				writer.WriteElementString("size", font.Size.ToString(CultureInfo.InvariantCulture));
				writer.WriteElementString("style", font.Style.ToString());
				writer.WriteElementString("unit", font.Unit.ToString());
				
				writer.WriteEndElement();		
			}
			catch(System.Exception)
			{
			}
		}

		/// <summary>
		/// SerializeFontFromTemplate serializes a font from an XML input stream.
		/// </summary>
		///
		public Font SerializeFontFromTemplate( 
			XmlTextReader reader, 
			TemplateFlags flags)
		{
			try
			{
				reader.ReadStartElement("font");

				String fontFamilyName = reader.ReadElementString("fontFamilyName");
				float size = (float)ReadNumber(reader.ReadElementString("size"));
				// The style and unit are parsed ignoring case, and a combined style such as "Bold,
				// Italic" parses back into the same flags.
				FontStyle fontStyle = (FontStyle)Enum.Parse(typeof(FontStyle), reader.ReadElementString("style"), true);
				GraphicsUnit unit = (GraphicsUnit)Enum.Parse(typeof(GraphicsUnit), reader.ReadElementString("unit"), true);

				reader.ReadEndElement();

				// Construction happens only after the closing tag has been read, so a partly read
				// element never yields a font.
				Font font = new Font(fontFamilyName, size, fontStyle, unit);
				return font;
			}
			catch(System.Exception)
			{
			}

			// Any read or parse failure falls back to a 10 point Arial font instead of null, so
			// callers always receive a usable font, but the reader may be left partway through the
			// element.
			return new Font("arial", 10);
		}

		/// <summary>
		/// Reads a number written with the invariant culture, falling back to the current culture
		/// for templates written before.
		/// </summary>
		protected static double ReadNumber(String text)
		{
			double value;
			if (!double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out value))
				value = System.Convert.ToDouble(text);
			return value;
		}
		#endregion


		/// <summary>
		/// FireChangedEvent notifies the parent container or object that one or
		/// more of it's properties have changed and as a result it should recalculate
		/// it's drawing parameters using the rect information provided.  
		/// </summary>
		///
		public void FireChangedEvent(Rectangle rect)
		{
			// Requests a repaint of only the given rectangle, without a layout pass.
			PropertyEventArgs pea = new PropertyEventArgs();
			pea.InvalidateChart = false;
			pea.Invalidate = true;
			pea.InvalidateRect = rect;
			pea.RecalcLayout = false;
			FirePropertyChangedEvent(pea);
		}


		/// <summary>
		/// FireChangedEvent notifies the parent container or object that one or
		/// more of it's properties have changed and as a result it should be
		/// invalidated.  
		/// </summary>
		///
		public void FireChangedEvent()
		{
			PropertyEventArgs pea = new PropertyEventArgs();
			pea.InvalidateChart = false;
			pea.Invalidate = true;
			// An empty rectangle is passed here, unlike the overload that takes a rectangle.
			pea.InvalidateRect = new Rectangle(0, 0, 0, 0);
			pea.RecalcLayout = false;
			FirePropertyChangedEvent(pea);
		}


		/// <summary>
		/// FireRedrawChartEvent notifies the parent container or object that one or
		/// more of it's properties have changed and as a result the chart should
		/// be redrawn.
		/// </summary>
		///
		protected void FireRedrawChartEvent()
		{
			// Asks for a full chart redraw rather than a repaint of this object alone.
			PropertyEventArgs pea = new PropertyEventArgs();
			pea.InvalidateChart = true;
			pea.Invalidate = false;
			pea.InvalidateRect = new Rectangle(0, 0, 0, 0);
			pea.RecalcLayout = false;
			FirePropertyChangedEvent(pea);
		}


		/// <summary>
		/// FireRecalcLayoutEvent notifies the parent container or object that one or
		/// more of it's properties have changed and as a result it should
		/// recalc the drawing objects.
		/// </summary>
		///
		protected void FireRecalcLayoutEvent()
		{
			// A layout recalculation also sets Invalidate, so a repaint always follows the new
			// layout.
			PropertyEventArgs pea = new PropertyEventArgs();
			pea.InvalidateChart = false;
			pea.Invalidate = true;
			pea.InvalidateRect = new Rectangle(0, 0, 0, 0);
			pea.RecalcLayout = true;
			FirePropertyChangedEvent(pea);
		}


		/// <summary>
		/// FirePropertyChangedEvent fires the propertyChanged events provided the event was hooked up.  Otherwise nothing is done.
		/// </summary>
		///
		protected void FirePropertyChangedEvent(PropertyEventArgs eventArgs)
		{
			// The null check makes firing harmless when nothing has subscribed.
			if (propertyChangedEvent != null)
			{
				propertyChangedEvent(this, eventArgs);
			}
		}

        /// <summary>
        /// Event fired whenever one of the properties in this object changes.
        /// </summary>
        /// 
        [Browsable(false)]
        public event PropertyChangedEventHandler PropertyChangedEvent
        {
            // The accessors are synchronized on this instance because the handler field is written
            // with a plain += and -=.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                propertyChangedEvent += value;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                propertyChangedEvent -= value;
            }
        }
	}
}
