using System;
using System.ComponentModel;

namespace ELDENIA.ADK.UI.BusinessClasses
{
	/// <summary>
	/// A property changed in a property editor: its name, the property it is part of (or null)
	/// and the kind of change to publish.
	/// </summary>
	public class PropertyChangedArgs : EventArgs
	{
		private string m_propertyName;
		private PropertyDescriptor m_parent;
		private ModificationType m_modificationType;

		public PropertyChangedArgs(string propertyName) : this(propertyName, null, ModificationType.Update)
		{
		}

		public PropertyChangedArgs(string propertyName, ModificationType modificationType) : this(propertyName, null, modificationType)
		{
		}

		public PropertyChangedArgs(string propertyName, PropertyDescriptor parent, ModificationType modificationType)
		{
			m_propertyName = propertyName;
			m_parent = parent;
			m_modificationType = modificationType;
		}

		public string PropertyName
		{
			get { return m_propertyName; }
		}

		public PropertyDescriptor Parent
		{
			get { return m_parent; }
		}

		public ModificationType ModificationType
		{
			get { return m_modificationType; }
			set { m_modificationType = value; }
		}
	}
}
