/*
 * Registers a document's objects by external ID and serves as the scope in which an external ID
 * must be unique. Add and Remove maintain the map. The indexer looks objects up. The uniqueness
 * check scans the registered IDs, and new values come from RootSerializer.GenerateUniqueValue
 * probing this same list.
 */
using System.Collections.Generic;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The objects of a document that other documents know, by external ID; itself the scope of
	/// external uniqueness.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class ExternalObjectList : IUniqueness
	{
		/// <summary>
		/// IDs are matched ignoring case, so "Q1" and "q1" are the same entry.
		/// </summary>
		private Dictionary<string, object> m_objects = new Dictionary<string, object>(System.StringComparer.OrdinalIgnoreCase);

		public void Add(string id, object obj)
		{
			// Adding an ID that is already present replaces its object instead of throwing.
			m_objects[id] = obj;
		}

		public void Remove(string id)
		{
			m_objects.Remove(id);
		}

		public object this[string id]
		{
			get
			{
				object obj;
				return (id != null && m_objects.TryGetValue(id, out obj)) ? obj : null;
			}
		}

		public bool IsObjectPropertyUnique(SerializableObject target, TypePropertiesArray typeProperties, int propertyIndex, object value, Comparer comparer)
		{
			foreach (KeyValuePair<string, object> item in m_objects)
				if (item.Value != target && comparer.Compare(item.Key, value) == 0) return false;
			return true;
		}

		public object GenerateUniqueValue(SerializableObject target, TypePropertiesArray typeProperties, int propertyIndex, object value, Comparer comparer)
		{
			return RootSerializer.GenerateUniqueValue(this, target, typeProperties, propertyIndex, value, comparer);
		}
	}
}
