using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Marks a property that is stored: its slot index in the object's property array, the XML
	/// element name (PropertyName, the property's own name when not given), the header key
	/// (PropertyAlias) and whether an empty owned object is created on validation.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
	public class DataPropertyAttribute : Attribute
	{
		private int m_index;
		private string m_propertyName;
		private string m_propertyAlias;
		private bool m_validate = true;
		private int m_serializationMask = DataProperty.AllSerializationMask;

		public DataPropertyAttribute(int index)
		{
			m_index = index;
		}

		public int Index { get { return m_index; } }

		public string PropertyName { get { return m_propertyName; } set { m_propertyName = value; } }

		public string PropertyAlias { get { return m_propertyAlias; } set { m_propertyAlias = value; } }

		public bool Validate { get { return m_validate; } set { m_validate = value; } }

		/// <summary>
		/// The serializations that write this property (see DataProperty.SerializationMask).
		/// </summary>
		public int SerializationMask { get { return m_serializationMask; } set { m_serializationMask = value; } }

		public virtual DataPropertyType Type { get { return DataPropertyType.Primitive; } }
	}
}
