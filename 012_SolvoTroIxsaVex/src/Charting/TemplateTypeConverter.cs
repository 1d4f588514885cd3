using System;
using System.ComponentModel;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Support for the template and TemplateEditor class.
	/// </summary>
	public class TemplateTypeConverter:System.ComponentModel.TypeConverter
	{
		/// <summary>
		/// Type converter support for converting the Template object to a string.
		/// </summary>
		public override object ConvertTo(ITypeDescriptorContext pContext, System.Globalization.CultureInfo pCulture, object pValue, Type pDestinationType)
		{
			// Every Template shows this fixed prompt in the grid; editing goes through the modal
			// TemplateEditor.
			if (pDestinationType == typeof(string)) 
				return "Click here to edit";
			return base.ConvertTo(pContext, pCulture, pValue, pDestinationType);
		}
	}
}
