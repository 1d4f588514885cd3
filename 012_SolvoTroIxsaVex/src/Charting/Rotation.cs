/*
 * Keeps the cage's rotation about each axis and its projection, and persists them as XML. Each
 * setter asks for a layout recalculation. The defaults turn the view 20 degrees about X and 30
 * about Y with no Z rotation, and the reader expects the elements in the order the writer puts
 * them.
 */
using System;
using System.ComponentModel;
using System.Xml;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The 3D view of the cage: rotation in degrees about each axis and the projection.
	/// </summary>
	[CLSCompliant(true)]
	public class Rotation : PropertyObject
	{
		internal float propXAxisRotation = 20;
		internal float propYAxisRotation = 30;
		internal float propZAxisRotation = 0;
		internal Projection propProjectionType = Projection.Axonometric;

		public float XAxisRotation
		{
			get{return propXAxisRotation;}
			set{propXAxisRotation = value; FireRecalcLayoutEvent();}
		}

		public float YAxisRotation
		{
			get{return propYAxisRotation;}
			set{propYAxisRotation = value; FireRecalcLayoutEvent();}
		}

		public float ZAxisRotation
		{
			get{return propZAxisRotation;}
			set{propZAxisRotation = value; FireRecalcLayoutEvent();}
		}

		public Projection ProjectionType
		{
			get{return propProjectionType;}
			set{propProjectionType = value; FireRecalcLayoutEvent();}
		}

		public override string ToString()
		{
			// Concatenation formats the floats with the current culture, so the defaults give
			// "X=20, Y=30, Z=0", but a fraction may show a comma on some systems.
			return "X=" + XAxisRotation + ", Y=" + YAxisRotation + ", Z=" + ZAxisRotation;
		}

		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				// Written with the invariant culture, so a value such as 12.5 reads back the same
				// whatever the machine's locale.
				writer.WriteElementString("xAxisRotation", XAxisRotation.ToString(System.Globalization.CultureInfo.InvariantCulture));
				writer.WriteElementString("yAxisRotation", YAxisRotation.ToString(System.Globalization.CultureInfo.InvariantCulture));
				writer.WriteElementString("zAxisRotation", ZAxisRotation.ToString(System.Globalization.CultureInfo.InvariantCulture));
				writer.WriteElementString("projectionType", ProjectionType.ToString());
			}
			catch(Exception){}
		}

		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				// Read in write order; the parsed number is narrowed to float, and the projection
				// name is matched ignoring case.
				XAxisRotation = (float)ReadNumber(reader.ReadElementString("xAxisRotation"));
				YAxisRotation = (float)ReadNumber(reader.ReadElementString("yAxisRotation"));
				ZAxisRotation = (float)ReadNumber(reader.ReadElementString("zAxisRotation"));
				ProjectionType = (Projection)Enum.Parse(typeof(Projection), reader.ReadElementString("projectionType"), true);
			}
			catch(Exception){}
		}
	}
}
