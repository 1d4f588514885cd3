/*
 * Attribute collection tied to a PropertyDescriptorEx. Lookups of CategoryAttribute or
 * DescriptionAttribute build a new attribute from the descriptor's current values, so later
 * SetCategory or SetDescription calls show up. Every other type is looked up in the stored
 * attribute array.
 */
using System;
using System.ComponentModel;
using System.Security.Permissions;

namespace ELDENIA.ADK.UI.ToolWindows
{
	public class AttributeCollectionEx : AttributeCollection
	{
		public AttributeCollectionEx(PropertyDescriptorEx pdesc, 
			params Attribute[] attributes) : base(attributes)
		{
			m_pdesc = pdesc;
		}//AttributeCollectionEx(...)

		public override Attribute this[Type attributeType]
		{	

			get
			{
				if (attributeType == typeof(System.ComponentModel.CategoryAttribute))
					return new CategoryAttribute(m_pdesc.Category);
				if (attributeType == typeof(System.ComponentModel.DescriptionAttribute))
					return new DescriptionAttribute(m_pdesc.Description);

				return base[attributeType];
			}
		
		}

		protected PropertyDescriptorEx m_pdesc;

	}
}
