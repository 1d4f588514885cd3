/*
 * Forwards the grid's ICustomTypeDescriptor calls to the wrapped PGWBase, so an expanded value
 * lists the same unhidden, resource-named descriptors as the wrapper itself; default event,
 * default property and events stay empty, as in PGWBase.
 */
using System;
using System.ComponentModel;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// A property wrapper as the value of a property of another wrapper: the grid expands it to
	/// the wrapped wrapper's properties, which edit the wrapped object.
	/// </summary>
	public struct PGWStruct : ICustomTypeDescriptor
	{
		private PGWBase m_wrapper;

		public PGWStruct(PGWBase wrapper)
		{
			m_wrapper = wrapper;
		}

		public override string ToString()
		{
			// Only ToString checks for a null wrapper, as in default(PGWStruct), and gives an
			// empty text then.
			return m_wrapper == null ? "" : m_wrapper.ToString();
		}

		public PropertyDescriptorCollection GetProperties(Attribute[] attributes) { return m_wrapper.GetProperties(attributes); }
		public PropertyDescriptorCollection GetProperties() { return m_wrapper.GetProperties(); }
		/// <summary>
		/// The wrapper, not this struct, is the owner, so descriptors read and set values on the
		/// wrapper's own properties.
		/// </summary>
		public object GetPropertyOwner(PropertyDescriptor pd) { return m_wrapper; }
		public AttributeCollection GetAttributes() { return m_wrapper.GetAttributes(); }
		public string GetClassName() { return m_wrapper.GetClassName(); }
		public string GetComponentName() { return m_wrapper.GetComponentName(); }
		public TypeConverter GetConverter() { return m_wrapper.GetConverter(); }
		public EventDescriptor GetDefaultEvent() { return null; }
		public PropertyDescriptor GetDefaultProperty() { return null; }
		public object GetEditor(Type editorBaseType) { return m_wrapper.GetEditor(editorBaseType); }
		public EventDescriptorCollection GetEvents(Attribute[] attributes) { return EventDescriptorCollection.Empty; }
		public EventDescriptorCollection GetEvents() { return EventDescriptorCollection.Empty; }
	}
}
