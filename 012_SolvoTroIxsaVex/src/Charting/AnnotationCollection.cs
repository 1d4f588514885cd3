using System;
using System.Collections;
using System.Web.UI;
using System.Xml;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The chart's list of Annotation objects; later ones are painted over earlier ones.
	/// </summary>
	[CLSCompliant(true)]
	public class AnnotationCollection : ArrayList
	{
		/// <summary>
		/// Writes the count, then each annotation.
		/// </summary>
		public void SerializeToTemplate(XmlTextWriter writer, TemplateFlags flags, string elementName)
		{
			writer.WriteStartElement(elementName);
			writer.WriteElementString("count", Count.ToString());
			foreach (Annotation a in this)
			{
				a.SerializeToTemplate(writer, flags, "annotation");
			}
			writer.WriteEndElement();
		}

		/// <summary>
		/// Replaces the annotations by those of the template.
		/// </summary>
		public void SerializeFromTemplate(XmlTextReader reader, TemplateFlags flags, string elementName)
		{
			reader.ReadStartElement(elementName);
			int count = Convert.ToInt32(reader.ReadElementString("count"));
			Clear();
			for (int i = 0; i < count; i++)
			{
				Annotation a = new Annotation();
				a.SerializeFromTemplate(reader, flags, "annotation");
				Add(a);
			}
			reader.ReadEndElement();
		}

		public void WriteImageMapInfo(HtmlTextWriter output)
		{
			foreach (Annotation a in this)
			{
				a.WriteImageMapInfo(output);
			}
		}

		public string WriteImageMapString()
		{
			string str = "";
			foreach (Annotation a in this)
			{
				str += a.WriteImageMapString();
			}
			return str;
		}
	}
}
