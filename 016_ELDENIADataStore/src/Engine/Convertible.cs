using System;
using System.ComponentModel;
using System.Globalization;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Value conversions of the store: every stored text is written and read in one culture, so a
	/// document reads back the same on any machine.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public static class Convertible
	{
		public static readonly CultureInfo UsedCulture = CultureInfo.InvariantCulture;

		public static readonly string EmptyString = string.Empty;

		/// <summary>
		/// Null, DBNull and the empty string are empty values.
		/// </summary>
		public static bool IsEmpty(object value)
		{
			return value == null || value is DBNull || (value is string && ((string)value).Length == 0);
		}

		/// <summary>
		/// Converts a stored value (usually text) to the property type: enums by name, primitives
		/// in UsedCulture, other types through their TypeConverter.
		/// </summary>
		public static object ChangeType(object value, Type type)
		{
			if (value == null || type.IsInstanceOfType(value))
				return value;
			if (type.IsEnum)
				return (value is string) ? Enum.Parse(type, (string)value) : Enum.ToObject(type, value);
			if (value is IConvertible && (type.IsPrimitive || type == typeof(string) || type == typeof(decimal) || type == typeof(DateTime)))
				return Convert.ChangeType(value, type, UsedCulture);
			return TypeDescriptor.GetConverter(type).ConvertFrom(null, UsedCulture, value);
		}
	}
}
