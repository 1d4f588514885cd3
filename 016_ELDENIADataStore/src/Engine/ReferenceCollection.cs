/*
 * Stores the IDs of objects owned elsewhere and resolves them through the document's global object
 * list on every access. Removing or cloning the collection never touches the referenced objects. A
 * clone shares its items with the original, and committing copies the clone's ID list back onto
 * the original. In XML, each reference is one ID element.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Collection of references to objects owned elsewhere in the document: it holds their IDs
	/// (one "Reference" element each) and hands out the objects.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public abstract class ReferenceCollection : StreamableCollection
	{
		private const string ReferenceElement = "Reference";

		public int Count { get { return m_list.Count; } }

		/// <summary>
		/// The object is looked up by the stored ID each time, so an ID whose object is gone yields
		/// null.
		/// </summary>
		public object this[int index] { get { return RootSerializer.GOL[m_list[index]]; } }

		/// <summary>
		/// An ID not held in this collection gives null even when the document has that object.
		/// </summary>
		public object this[string id] { get { return m_list.Contains(id) ? RootSerializer.GOL[id] : null; } }

		public override IEnumerator GetEnumerator()
		{
			// Enumerates a snapshot, skipping IDs that no longer resolve to an object.
			List<object> objects = new List<object>();
			foreach (object id in m_list)
			{
				object obj = RootSerializer.GOL[id];
				if (obj != null) objects.Add(obj);
			}
			return objects.GetEnumerator();
		}

		protected void AddReference(DataObject obj)
		{
			// Each ID is held only once.
			if (!m_list.Contains(obj.ID)) m_list.Add(obj.ID);
		}

		protected void RemoveReference(DataObject obj)
		{
			m_list.Remove(obj.ID);
		}

		/// <summary>
		/// Referenced objects are not owned, so nothing of theirs is removed with the collection.
		/// </summary>
		protected override void RemoveObjectHierarchy(DataObject deleteTarget)
		{
			// Only the IDs are dropped; the referenced objects stay in the document.
			m_list.Clear();
		}

		protected override object CreateItemClone(object item, string cloneRootID, Serializable parent)
		{
			// A clone holds the same references, because the items are not owned and are not
			// copied.
			return item;
		}

		/// <summary>
		/// On commit, the original's IDs are replaced wholesale by the clone's list.
		/// </summary>
		protected override void UpdateCloneItems()
		{
			((ReferenceCollection)Original).m_list.Clear();
			((ReferenceCollection)Original).m_list.AddRange(m_list.ToArray());
		}

		protected override void Serialize(XmlWriter writer, int serializationMask)
		{
			foreach (object id in m_list)
				writer.WriteElementString(ReferenceElement, (string)id);
		}

		protected override void Deserialize(XmlReader reader)
		{
			// An empty element means no references.
			if (reader.IsEmptyElement) return;
			string root = reader.Name;
			reader.Read();
			while (!reader.EOF && !(reader.NodeType == XmlNodeType.EndElement && reader.Name == root))
			{
				if (reader.NodeType == XmlNodeType.Element && reader.Name == ReferenceElement)
					m_list.AddWOE(DeserializeReferenceMember(reader));
				// Advances past every node, whether or not it is a Reference, until the
				// collection's end tag.
				reader.Read();
			}
		}
	}
}
