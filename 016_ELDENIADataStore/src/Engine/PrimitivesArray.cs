using System;
using System.Collections.Generic;
using System.Xml;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// An array property in XML: one "Item" element per value, written in Convertible.UsedCulture.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class PrimitivesArray : IXmlSerializable
	{
		private const string ItemElement = "Item";

		private Type m_elementType;
		private List<object> m_items = new List<object>();

		public PrimitivesArray(Type elementType)
		{
			m_elementType = elementType;
		}

		public static PrimitivesArray FromArray(Array array)
		{
			PrimitivesArray result = new PrimitivesArray(array.GetType().GetElementType());
			foreach (object item in array) result.m_items.Add(item);
			return result;
		}

		public Array ToArray()
		{
			Array result = Array.CreateInstance(m_elementType, m_items.Count);
			for (int i = 0; i < m_items.Count; i++) result.SetValue(m_items[i], i);
			return result;
		}

		void IXmlSerializable.WriteXml(XmlWriter writer, int serializationMask)
		{
			foreach (object item in m_items)
				writer.WriteElementString(ItemElement, (item is IConvertible) ? ((IConvertible)item).ToString(Convertible.UsedCulture) : Convert.ToString(item));
		}

		/// <summary>
		/// Reads the items of the element the reader is on and stops on its end tag.
		/// </summary>
		void IXmlSerializable.ReadXml(XmlReader reader)
		{
			if (reader.IsEmptyElement) return;
			string root = reader.Name;
			reader.Read();
			while (!reader.EOF && !(reader.NodeType == XmlNodeType.EndElement && reader.Name == root))
			{
				if (reader.NodeType == XmlNodeType.Element && reader.Name == ItemElement)
				{
					m_items.Add(Convertible.ChangeType(reader.ReadString(), m_elementType));
					reader.Read();
				}
				else
					reader.Read();
			}
		}
	}
}
