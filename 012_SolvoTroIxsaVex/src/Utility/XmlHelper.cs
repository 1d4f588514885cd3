using System;
using System.Xml;

namespace SolvoTro.IxsaVex.Utility
{
	/// <summary>
	/// Template writing helpers.
	/// </summary>
	public class XmlHelper
	{
		/// <summary>
		/// Writes the element; a null value is written as an empty element, so the reader still
		/// finds it in its place.
		/// </summary>
		public static void WriteElementString(XmlTextWriter writer, string localName, string value)
		{
			writer.WriteElementString(localName, (value == null) ? "" : value);
		}
	}
}
