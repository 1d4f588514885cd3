/*
 * Points at one property slot of a store object by index. It reads the slot's description and its
 * value through the object's ISerializableObject arrays.
 */
namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// One property slot of an object, found by a search; setting PropertyValue writes the slot
	/// directly.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class ObjectPropertyInfo
	{
		private SerializableObject m_object;
		private int m_index;

		public ObjectPropertyInfo(SerializableObject obj, int index)
		{
			m_object = obj;
			m_index = index;
		}

		/// <summary>
		/// Resolves the slot index from the property name through the type's property table.
		/// </summary>
		public ObjectPropertyInfo(SerializableObject obj, string propertyName)
			: this(obj, ((ISerializableObject)obj).TypeProperties.GetIndex(propertyName))
		{
		}

		public SerializableObject Object { get { return m_object; } }

		public int Index { get { return m_index; } }

		public DataProperty Property { get { return ((ISerializableObject)m_object).TypeProperties[m_index]; } }

		public object PropertyValue
		{
			get { return ((ISerializableObject)m_object).Properties[m_index]; }
			// Writes straight into the Properties array without going through SetProperty.
			set { ((ISerializableObject)m_object).Properties[m_index] = value; }
		}
	}
}
