/*
 * Converts enum values to and from display texts for a property grid. GetText looks the member
 * name up in the resource table of the property's TypeConverterResourceAttribute. ConvertFrom
 * reverses this by converting each member and comparing the texts. When
 * TypeConverterItemsAttribute is present, the dropdown offers only its values.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Globalization;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// Shows an enum property by the display texts of its TypeConverterResourceAttribute (the member
	/// name when the table has none) and offers the values of its TypeConverterItemsAttribute, or all
	/// members.
	/// </summary>
	public class CustomEnumConverter : EnumConverter
	{
		public CustomEnumConverter(Type type)
			: base(type)
		{
		}

		private static T GetAttribute<T>(ITypeDescriptorContext context) where T : Attribute
		{
			// Without a context or a property descriptor, as in a conversion made outside the
			// grid, no attribute is found and plain member names are used.
			if (context == null || context.PropertyDescriptor == null)
				return null;
			return context.PropertyDescriptor.Attributes[typeof(T)] as T;
		}

		private string GetText(ITypeDescriptorContext context, object value, CultureInfo culture)
		{
			string name = Enum.GetName(EnumType, value);
			TypeConverterResourceAttribute res = GetAttribute<TypeConverterResourceAttribute>(context);
			if (res != null && name != null)
			{
				string text = null;
				try { text = res.ResourceManager.GetString(name, culture); }
				catch (System.Resources.MissingManifestResourceException) { }
				if (!string.IsNullOrEmpty(text))
					return text;
			}
			// A value that is no defined member, such as combined flags, has no name and falls
			// back to value.ToString().
			return name != null ? name : value.ToString();
		}

		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			if (destinationType == typeof(string) && value != null && EnumType.IsInstanceOfType(value))
				return GetText(context, value, culture);
			return base.ConvertTo(context, culture, value, destinationType);
		}

		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			string text = value as string;
			if (text != null)
			{
				foreach (object item in Enum.GetValues(EnumType))
				{
					// Matched against the culture's display texts; a string that matches none goes
					// to EnumConverter, which parses member names.
					if (GetText(context, item, culture) == text)
						return item;
				}
			}
			return base.ConvertFrom(context, culture, value);
		}

		public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			TypeConverterItemsAttribute items = GetAttribute<TypeConverterItemsAttribute>(context);
			if (items != null)
				return new StandardValuesCollection(items.Items);
			return base.GetStandardValues(context);
		}

		public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
		{
			// Only listed values can be chosen; the grid offers no free text entry.
			return true;
		}
	}
}
