using System;
using System.Collections;
using System.Collections.Generic;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Every object of a document by ID, grouped by class prefix. New IDs are the class prefix and
	/// the next number not in use (e.g. "081", "082" for queues).
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class GlobalObjectList
	{
		private Dictionary<string, GroupHashtable> m_classes = new Dictionary<string, GroupHashtable>();
		private Hashtable m_objects = new Hashtable();
		private Dictionary<string, int> m_counters = new Dictionary<string, int>();

		public void Add(string classID, string id, object obj)
		{
			if (m_objects.ContainsKey(id))
				throw new Exception("Object ID '" + id + "' already exists.");
			GetDataObjectHashtable(classID).Add(id, obj);
			m_objects.Add(id, obj);
		}

		public void Remove(string classID, string id)
		{
			GetDataObjectHashtable(classID).Remove(id);
			m_objects.Remove(id);
		}

		public bool ContainsKey(string classID, string id)
		{
			return GetDataObjectHashtable(classID).ContainsKey(id);
		}

		public object this[object id]
		{
			get { return (id != null) ? m_objects[id] : null; }
		}

		public object this[string classID, object id]
		{
			get { return (id != null) ? GetDataObjectHashtable(classID)[id] : null; }
		}

		public int Count { get { return m_objects.Count; } }

		/// <summary>
		/// The objects of one class (ID to object); empty for a class with none.
		/// </summary>
		public GroupHashtable GetDataObjectHashtable(string classID)
		{
			GroupHashtable table;
			if (!m_classes.TryGetValue(classID ?? string.Empty, out table))
			{
				table = new GroupHashtable();
				m_classes.Add(classID ?? string.Empty, table);
			}
			return table;
		}

		public string GenerateNewID(string classID)
		{
			int counter;
			m_counters.TryGetValue(classID ?? string.Empty, out counter);
			string id;
			do
			{
				counter++;
				id = classID + counter.ToString(Convertible.UsedCulture);
			}
			while (m_objects.ContainsKey(id) || m_objects.ContainsKey(id + CloneableObject._CloneIDSuffix));
			m_counters[classID ?? string.Empty] = counter;
			return id;
		}
	}
}
