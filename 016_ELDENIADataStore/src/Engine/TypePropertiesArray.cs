using System;
using System.Collections.Generic;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The stored properties of a class, position i holding the property of slot i, with the
	/// class's ID prefix.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class TypePropertiesArray
	{
		private Type m_type;
		private string m_classID;
		private DataProperty[] m_properties;
		private Dictionary<string, int> m_indexes = new Dictionary<string, int>();

		public TypePropertiesArray(Type type, string classID, DataProperty[] properties)
		{
			m_type = type;
			m_classID = classID;
			m_properties = properties;
			foreach (DataProperty property in properties)
				m_indexes[property.Name] = property.Index;
		}

		public Type Type { get { return m_type; } }

		public string ClassID { get { return m_classID; } }

		public int Length { get { return m_properties.Length; } }

		public DataProperty this[int index] { get { return m_properties[index]; } }

		/// <summary>
		/// Slot index of the property of that (XML) name, or -1.
		/// </summary>
		public int GetIndex(string name)
		{
			int index;
			return (name != null && m_indexes.TryGetValue(name, out index)) ? index : -1;
		}
	}
}
