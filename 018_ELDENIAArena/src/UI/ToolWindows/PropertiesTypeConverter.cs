using System;
using System.ComponentModel;

namespace ELDENIA.Arena.UI.ToolWindows
{
	/// <summary>
	/// Shows a property whose value is a property wrapper as an expandable row of that wrapper's
	/// properties, summed up by the wrapper's ToString.
	/// </summary>
	public class PropertiesTypeConverter : ExpandableObjectConverter
	{
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
		{
			if (destinationType == typeof(string) && value != null)
				return value.ToString();
			return base.ConvertTo(context, culture, value, destinationType);
		}
	}
}
