using System;
using System.Collections.Generic;
using System.Reflection;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Description of one stored property of a class: slot index, XML name, kind, uniqueness scope,
	/// default value and the serializations that write it.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class DataProperty
	{
		/// <summary>
		/// Mask of a property written by every serialization.
		/// </summary>
		public const int AllSerializationMask = -1;

		private int m_index;
		private string m_name;
		private string m_alias;
		private DataPropertyType m_type;
		private PropertyInfo m_info;
		private Scope m_uniqueness;
		private bool m_validate;
		private bool m_canBeEmpty;
		private bool m_generateValue;
		private object m_defaultValue;
		private bool m_cdata;
		private bool m_xml;
		private int m_serializationMask = AllSerializationMask;
		private List<AltPropertyInfo> m_altInfos = new List<AltPropertyInfo>();

		public DataProperty(int index, string name, string alias, DataPropertyType type, PropertyInfo info, Scope uniqueness, bool validate, bool canBeEmpty, bool generateValue, object defaultValue, bool cdata, bool xml)
		{
			m_index = index;
			m_name = (name != null) ? name : info.Name;
			m_alias = (alias != null) ? alias : m_name;
			m_type = type;
			m_info = info;
			m_uniqueness = uniqueness;
			m_validate = validate;
			m_canBeEmpty = canBeEmpty;
			m_generateValue = generateValue;
			m_cdata = cdata;
			m_xml = xml;
			// The default has the property's own type (e.g. DefaultValue(0) on a double is 0.0), and a
			// value type with no declared default takes its zero value.
			Type propertyType = info.PropertyType;
			if (defaultValue != null && type != DataPropertyType.Object && type != DataPropertyType.Array)
				defaultValue = Convertible.ChangeType(defaultValue, propertyType);
			else if (defaultValue == null && propertyType.IsValueType && type != DataPropertyType.Object)
				defaultValue = Activator.CreateInstance(propertyType);
			m_defaultValue = defaultValue;
			DataPropertyAttribute dpa = Attribute.GetCustomAttribute(info, typeof(DataPropertyAttribute), true) as DataPropertyAttribute;
			if (dpa != null) m_serializationMask = dpa.SerializationMask;
		}

		public int Index { get { return m_index; } }

		public string Name { get { return m_name; } }

		public string Alias { get { return m_alias; } }

		public DataPropertyType Type { get { return m_type; } }

		public PropertyInfo Info { get { return m_info; } }

		public Scope Uniqueness { get { return m_uniqueness; } }

		public bool Validate { get { return m_validate; } }

		public bool CanBeEmpty { get { return m_canBeEmpty; } }

		public bool GenerateValue { get { return m_generateValue; } }

		public object DefaultValue { get { return m_defaultValue; } }

		public bool CDATA { get { return m_cdata; } }

		public bool XML { get { return m_xml; } }

		/// <summary>
		/// Bits of the serializations that write this property; a serialization asks with its own
		/// mask and writes the properties sharing a bit with it.
		/// </summary>
		public int SerializationMask { get { return m_serializationMask; } }

		public List<AltPropertyInfo> AltInfos { get { return m_altInfos; } }

		/// <summary>
		/// The type of an object read from the element of that name: the alternative type of that
		/// name, else the only alternative type, else the property's own type.
		/// </summary>
		public Type GetTypeByName(string name)
		{
			foreach (AltPropertyInfo info in m_altInfos)
				if (info.Type.Name == name) return info.Type;
			if (m_altInfos.Count == 1) return m_altInfos[0].Type;
			return m_info.PropertyType;
		}
	}
}
