/*
 * Reads and writes a typed collection as XML. Each item is written as an element named after its
 * runtime type. On reading, that name is looked up in ItemTypes, and the item is built through
 * DeserializeOwnedMember. SortBy reorders the items by the value of one named property.
 */
using System;
using System.Collections;
using System.Xml;

namespace ELDENIA.DataStore.Engine
{
	[System.Runtime.InteropServices.ComVisible(false)]
	public abstract class MemberCollection : TypedCollection
	{
		protected override void Deserialize(XmlReader reader)
		{
			// An empty element means the collection has no items.
			if (!reader.IsEmptyElement)
			{
				// The container's own name marks the end tag that ends the loop.
				string nodeName = reader.Name;

				reader.Read();

				while (!reader.EOF)
				{
					switch (reader.NodeType)
					{
						case XmlNodeType.Element:
							// An element whose name matches no item type gives a null type, Create
							// returns null, and the element is skipped whole.
							Serializable member = DeserializeOwnedMember(GetItemType(reader.Name), reader);
							if (member != null)
							{
								m_list.AddWOE(member);
								reader.Read();
							}
							else
							{
								reader.Skip();
							}
							break;

						case XmlNodeType.EndElement:
							// End tags with any other name belong to nested content and are
							// stepped over.
							if (reader.Name == nodeName)
							{
								return;
							}
							else
							{
								reader.Read();
							}
							break;

						default:
							// Any node other than an element or end tag, such as text or a
							// comment, throws.
							throw new Exception("Something was not deserialized correctly! Check deserialization procedure.");
					}
				}
			}
		}

		protected override void Serialize(XmlWriter writer, int serializationMask)
		{
			// Every item must be a SerializableObject, or the foreach cast throws.
			foreach (SerializableObject item in m_list)
			{
				writer.WriteStartElement(item.GetType().Name);
			    ((IXmlSerializable) item).WriteXml(writer, serializationMask);
				writer.WriteEndElement();
			}
		}

		#region SortBy
		[System.Runtime.InteropServices.ComVisible(false)]
		public void SortBy(string propertyName, IComparer comparer)
		{
			SortCollectionBy(propertyName, comparer);
		}

		public void SortBy(string propertyName, Sort sortType)
		{
			SortCollectionBy(propertyName, sortType);
		}

		protected void SortCollectionBy(string propertyName, Sort sortType)
		{
			SortCollectionBy(propertyName, new Comparer(sortType));
		}

		protected void SortCollectionBy(string propertyName, IComparer comparer)
		{
			if (m_list.Count > 0)
			{
				ISerializableObject[] items = new ISerializableObject[m_list.Count];
				object[] obj = new object[m_list.Count];

				m_list.CopyTo(items, 0);

				// With a single item type, the property index is looked up once from the first
				// item and reused for all items.
				if (ItemTypes.Length == 1)
				{
					int index = -1;
					if (items.Length > 0)
					{
						index = items[0].TypeProperties.GetIndex(propertyName);
					}
					for (int i = 0; i < items.Length; i++)
					{
						obj[i] = items[i].Properties[index];
					}
				}
				else
				{
					for (int i = 0; i < m_list.Count; i++)
					{
						obj[i] = items[i].Properties[items[i].TypeProperties.GetIndex(propertyName)];
					}
				}

				// Array.Sort orders the keys in obj and applies the same permutation to items. For
				// example, keys [3,1,2] with items [X,Y,Z] give [Y,Z,X], and the list is then
				// rebuilt in that order.
				Array.Sort(obj, items, comparer);
				m_list.Clear();
				m_list.AddRange(items);
			}
		}
		#endregion
	}
}
