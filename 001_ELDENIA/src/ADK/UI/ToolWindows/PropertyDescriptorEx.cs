/*
 * Wraps an existing property descriptor so a property grid can show it with its own display name,
 * description and category, plus extra hide and read-only flags. Reading, writing, resetting and
 * serializing values, as well as Name, property type and component type, are forwarded to the
 * wrapped descriptor.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Security.Permissions;

namespace ELDENIA.ADK.UI.ToolWindows
{
	public class PropertyDescriptorEx : PropertyDescriptor
	{
		public PropertyDescriptorEx(PropertyDescriptor basePropertyDescriptor,
			string displayName, 
			string description,
			string category,
			bool inheritedReadOnlyFlag) : base(basePropertyDescriptor)
		{ 
 
			if (basePropertyDescriptor == null)
				throw new NullReferenceException();

			m_baseDescriptor = basePropertyDescriptor;
			m_displayName = displayName;
			m_description = description;
			m_category = category;
			ReadOnlyFlag = inheritedReadOnlyFlag;

		}// PropertyDescriptorEx(...)

		#region properties

		public bool HideFlag {get; set;}
		public bool ReadOnlyFlag { get; set; }
		public bool InheritedReadOnlyFlag { get; set; }

		#endregion

		#region methods

		/// <summary>
		/// Category, DisplayName and Description override only getters, so these methods are how
		/// they change after construction.
		/// </summary>
		public void SetCategory(string value)
		{
			m_category = value;
		}
		public void SetDisplayName(string value)
		{
			m_displayName = value;
		}
		public void SetDescription(string value)
		{
			m_description = value;
		}

		#endregion 

		#region overrides

		public override bool CanResetValue(object component)
		{
			return m_baseDescriptor.CanResetValue(component);
		}

		public override Type ComponentType
		{
			get{return m_baseDescriptor.ComponentType;}
		}

		public override object GetValue(object component)
		{
			return m_baseDescriptor.GetValue(component);
		}

		public override bool IsReadOnly
		{
			get
			{
				// Any one of the three sources makes the property read-only; none of them can make
				// a read-only wrapped descriptor writable.
				return (InheritedReadOnlyFlag || ReadOnlyFlag || m_baseDescriptor.IsReadOnly);
			}
		}

		public override bool IsBrowsable
		{
			get
			{
				// HideFlag can only hide a property; it cannot show one that the wrapped
				// descriptor marks as not browsable.
				return (HideFlag == false && m_baseDescriptor.IsBrowsable);
			}
		}

		public override Type PropertyType
		{
			get{return m_baseDescriptor.PropertyType;}
		}

		public override void ResetValue(object component)
		{
			m_baseDescriptor.ResetValue(component);
		}

		public override void SetValue(object component, object value)
		{
			m_baseDescriptor.SetValue(component, value);
		}

		public override bool ShouldSerializeValue(object component)
		{
			return m_baseDescriptor.ShouldSerializeValue(component);	
		}

		protected override AttributeCollection CreateAttributeCollection()
		{
			// The attribute array copied from the wrapped descriptor by the base constructor is
			// wrapped, so Category and Description lookups follow this descriptor's fields.
			return new AttributeCollectionEx(this,this.AttributeArray);
		}

		#endregion

		#region readonly overrides

		// getters only!

		public override string Name
		{
			// Name stays that of the wrapped property, so lookups by name still find it while only
			// DisplayName changes.
			get{return m_baseDescriptor.Name;}
		}

		public override string DisplayName 
		{
			get{return m_displayName;}
		}

		public override string Category 
		{
			get{return m_category;}
		}

		public override string Description 
		{
			get{return m_description;}
		}

		#endregion

		#region members

		protected string m_displayName;
		protected string m_description;
		protected string m_category;
		protected PropertyDescriptor m_baseDescriptor;

		#endregion
	}
}
