using System;
using System.Collections.Generic;
using System.ComponentModel;
using ELDENIA.ADK.UI.BusinessClasses;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// Base of the property wrappers that the Properties window shows for a business object.
	/// The grid sees the wrapper's own public properties, each through a PropertyDescriptorEx
	/// (PropertyDescriptors, by name) whose display name, description and category come from the
	/// wrapper's resources ([PGWResourceFile]: "&lt;name&gt;.DisplayName", ".Description",
	/// ".Category") and which a wrapper can hide or make read-only.
	/// </summary>
	public class PGWBase : IPropertyEditor, ICustomTypeDescriptor
	{
		public const string PROPERTY_CATEGORY_BASIC = "Basic";

		protected BCBase m_BCBaseObject;
		private bool m_readOnly;
		private PGWResourceManager m_resManager;
		private Dictionary<string, PropertyDescriptorEx> m_propertyDescriptors;

		public event EventHandler NameChanged;
		public event EventHandler RefreshContent;
		public event PropertyChangedHandler PropertyChanged;

		public PGWBase(BCBase bcObject) : this(bcObject, false)
		{
		}

		/// <param name="dataObject">The business object edited (another data context gives no business object).</param>
		public PGWBase(object dataObject, bool readOnly)
		{
			m_BCBaseObject = dataObject as BCBase;
			m_readOnly = readOnly;
		}

		[Browsable(false)]
		public virtual BCBase DataObject
		{
			get { return m_BCBaseObject; }
		}

		[Browsable(false)]
		public bool IsReadOnly
		{
			get { return m_readOnly; }
			set { m_readOnly = value; }
		}

		[Browsable(false)]
		public virtual string DisplayName
		{
			get { return m_BCBaseObject != null ? m_BCBaseObject.Name : ""; }
		}

		[Browsable(false)]
		public virtual string HelpTopic
		{
			get { return null; }
		}

		protected PGWResourceManager ResManager
		{
			get
			{
				if (m_resManager == null)
					m_resManager = new PGWResourceManager(GetType(), null);
				return m_resManager;
			}
		}

		/// <summary>
		/// The descriptors of the wrapper's properties by name.
		/// </summary>
		[Browsable(false)]
		public Dictionary<string, PropertyDescriptorEx> PropertyDescriptors
		{
			get
			{
				if (m_propertyDescriptors == null)
				{
					m_propertyDescriptors = new Dictionary<string, PropertyDescriptorEx>();
					foreach (PropertyDescriptor pd in TypeDescriptor.GetProperties(this, true))
					{
						if (!pd.IsBrowsable)
							continue;
						string displayName = ResManager.GetString(pd.Name + ".DisplayName");
						string description = ResManager.GetString(pd.Name + ".Description");
						string category = ResManager.GetString(pd.Name + ".Category");
						m_propertyDescriptors[pd.Name] = new PropertyDescriptorEx(pd,
							displayName != null ? displayName : pd.DisplayName,
							description != null ? description : pd.Description,
							category != null ? category : PROPERTY_CATEGORY_BASIC,
							m_readOnly || pd.IsReadOnly);
					}
				}
				return m_propertyDescriptors;
			}
		}

		void IPropertyEditor.OnPropertyChanged(PropertyDescriptor property, PropertyDescriptor parent)
		{
			OnPropertyChanged(property, parent);
		}

		/// <summary>
		/// Called by the grid after it set a property (part of parent, or null): the business
		/// object is told, then the listeners, and for Name the name listeners.
		/// </summary>
		protected virtual void OnPropertyChanged(PropertyDescriptor property, PropertyDescriptor parent)
		{
			if (DataObject != null)
				DataObject.OnPropertyChanged(property.Name);
			OnPropertyChanged(new PropertyChangedArgs(property.Name, parent, ModificationType.Update));
			if (property.Name == "Name")
				OnNameChanged();
		}

		/// <summary>
		/// Reports a change of the named property (made by the wrapper itself).
		/// </summary>
		protected void OnPropertyChanged(string propertyName)
		{
			OnPropertyChanged(new PropertyChangedArgs(propertyName));
		}

		/// <summary>
		/// Tells the PropertyChanged listeners (the Properties window publishes the change).
		/// </summary>
		protected virtual void OnPropertyChanged(PropertyChangedArgs args)
		{
			if (PropertyChanged != null)
				PropertyChanged(this, args);
		}

		protected virtual void OnNameChanged()
		{
			if (NameChanged != null)
				NameChanged(this, EventArgs.Empty);
		}

		void IPropertyEditor.OnRefreshContent()
		{
			OnRefreshContent();
		}

		/// <summary>
		/// Reads the values of the edited object again (the grid is told to show them).
		/// </summary>
		protected virtual void OnRefreshContent()
		{
			if (RefreshContent != null)
				RefreshContent(this, EventArgs.Empty);
		}

		/// <summary>
		/// This wrapper as a value that the grid shows expandable under a property of another
		/// wrapper.
		/// </summary>
		public PGWStruct ToStruct()
		{
			return new PGWStruct(this);
		}

		public override string ToString()
		{
			return DisplayName;
		}

		#region ICustomTypeDescriptor

		public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
		{
			List<PropertyDescriptor> list = new List<PropertyDescriptor>();
			foreach (PropertyDescriptorEx pd in PropertyDescriptors.Values)
				if (!pd.HideFlag)
					list.Add(pd);
			return new PropertyDescriptorCollection(list.ToArray());
		}

		public PropertyDescriptorCollection GetProperties()
		{
			return GetProperties(null);
		}

		public AttributeCollection GetAttributes() { return TypeDescriptor.GetAttributes(this, true); }
		public string GetClassName() { return TypeDescriptor.GetClassName(this, true); }
		public string GetComponentName() { return DisplayName; }
		public TypeConverter GetConverter() { return TypeDescriptor.GetConverter(this, true); }
		public EventDescriptor GetDefaultEvent() { return null; }
		public PropertyDescriptor GetDefaultProperty() { return null; }
		public object GetEditor(Type editorBaseType) { return TypeDescriptor.GetEditor(this, editorBaseType, true); }
		public EventDescriptorCollection GetEvents(Attribute[] attributes) { return EventDescriptorCollection.Empty; }
		public EventDescriptorCollection GetEvents() { return EventDescriptorCollection.Empty; }
		public object GetPropertyOwner(PropertyDescriptor pd) { return this; }

		#endregion
	}
}
