/*
 * Holds a high and a low Y value with line and fill modes, and turns them into drawing objects for
 * the plot. Setting a value or a mode asks for a layout recalculation, while edits made inside the
 * line and fill sub-objects are passed on as property changes instead. GenerateDrawingObjects does
 * nothing unless it gets both axes. The XML pair writes and reads the same elements in the same
 * fixed order.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A high and a low limit on the Y axis, drawn as lines (LimitLineMode) and as fills inside or
	/// outside the band between them (LimitFillMode).
	/// </summary>
	[CLSCompliant(true)]
	public class LimitLine : PropertyObject
	{
		internal double propHighValue = 0;
		internal double propLowValue = 0;
		internal LimitLineMode propLimitLineMode = LimitLineMode.Off;
		internal LimitFillMode propLimitFillMode = LimitFillMode.Off;
		internal Line propLineProperties = new Line(Color.Red, 2);
		internal Background propFillProperties = new Background(50, Color.LightPink);

		public LimitLine()
		{
			// The sub-objects have no public setters, so handlers hooked once here stay with them,
			// and a change inside either one reaches this object's listeners through
			// SubObjectChanged.
			propLineProperties.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(SubObjectChanged);
			propFillProperties.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(SubObjectChanged);
		}

		public double HighValue
		{
			get{return propHighValue;}
			set{propHighValue = value; FireRecalcLayoutEvent();}
		}

		public double LowValue
		{
			get{return propLowValue;}
			set{propLowValue = value; FireRecalcLayoutEvent();}
		}

		public LimitLineMode LimitLineMode
		{
			get{return propLimitLineMode;}
			set{propLimitLineMode = value; FireRecalcLayoutEvent();}
		}

		public LimitFillMode LimitFillMode
		{
			get{return propLimitFillMode;}
			set{propLimitFillMode = value; FireRecalcLayoutEvent();}
		}

		public Line LineProperties
		{
			get{return propLineProperties;}
		}

		public Background FillProperties
		{
			get{return propFillProperties;}
		}

		private void SubObjectChanged(object sender, PropertyEventArgs e)
		{
			FirePropertyChangedEvent(e);
		}

		/// <summary>
		/// The fills go under the series (the clip list is painted in order, so they go first) and
		/// the lines over them, in the trend list.
		/// </summary>
		internal void GenerateDrawingObjects(ArrayList visObjListTrend, ArrayList visObjListClip, AxisX xAxis, AxisY yAxis)
		{
			// Without both axes no value can be placed on screen, so neither list gets anything.
			if (xAxis == null || yAxis == null)
				return;
			if (LimitFillMode.Off != propLimitFillMode)
			{
				// Inserting at index 0 rather than appending puts the fill ahead of everything
				// already in the clip list, so it is painted first and lies beneath the series.
				visObjListClip.Insert(0, new LimitVisualFill(this, xAxis, yAxis));
			}
			if (LimitLineMode.Off != propLimitLineMode)
			{
				visObjListTrend.Add(new LimitVisualLine(this, xAxis, yAxis));
			}
		}

		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				// The invariant culture keeps the decimal separator fixed, so 1.5 is written as
				// "1.5" on any machine and reads back as the same number.
				writer.WriteElementString("highValue", HighValue.ToString(System.Globalization.CultureInfo.InvariantCulture));
				writer.WriteElementString("lowValue", LowValue.ToString(System.Globalization.CultureInfo.InvariantCulture));
				writer.WriteElementString("limitLineMode", LimitLineMode.ToString());
				writer.WriteElementString("limitFillMode", LimitFillMode.ToString());
				LineProperties.SerializeToTemplate(writer, flags, "lineProperties");
				FillProperties.SerializeToTemplate(writer, flags, "fillProperties");
			}
			catch(Exception){}
		}

		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				// Elements are read in the order they were written, and each setter raises a
				// layout recalculation as it runs; an exception stops reading, and the values
				// already set are kept.
				HighValue = ReadNumber(reader.ReadElementString("highValue"));
				LowValue = ReadNumber(reader.ReadElementString("lowValue"));
				LimitLineMode = (LimitLineMode)Enum.Parse(typeof(LimitLineMode), reader.ReadElementString("limitLineMode"), true);
				LimitFillMode = (LimitFillMode)Enum.Parse(typeof(LimitFillMode), reader.ReadElementString("limitFillMode"), true);
				LineProperties.SerializeFromTemplate(reader, flags, "lineProperties");
				FillProperties.SerializeFromTemplate(reader, flags, "fillProperties");
			}
			catch(Exception){}
		}
	}
}
