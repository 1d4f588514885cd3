/*
 * Turns a Vector2D into the text "X; Y" and reads that text back, with the culture's list
 * separator between the two numbers, so the property grid can show and edit the vector. Being an
 * ExpandableObjectConverter, it also lets the grid expand the vector. Text goes through
 * ConvertFrom, and vectors go through ConvertTo. Any other type or target goes to the base
 * converter.
 */
using System;
using System.ComponentModel;
using System.Globalization;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization {
    /// <summary>
    /// Shows a Vector2D as "X; Y" (list separator of the culture), expands to X and Y, and reads the
    /// same text back.
    /// </summary>
    public class Vector2DConverter : ExpandableObjectConverter {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType) {
            return sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) {
            string text = value as string;
            if (text != null) {
                culture = culture ?? CultureInfo.CurrentCulture;
                // Splits only on the first character of the list separator. For example, with ","
                // and "1.5, 2", the parts are "1.5" and " 2", which the next line trims and parses
                // as 1.5 and 2.
                string[] parts = text.Split(culture.TextInfo.ListSeparator[0]);
                if (parts.Length != 2)
                    throw new FormatException("Expected two values: X" + culture.TextInfo.ListSeparator + " Y");
                // A part that is not a number in this culture makes double.Parse throw a
                // FormatException.
                return new Vector2D(double.Parse(parts[0].Trim(), culture), double.Parse(parts[1].Trim(), culture));
            }
            return base.ConvertFrom(context, culture, value);
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) {
            Vector2D vector = value as Vector2D;
            if (destinationType == typeof(string) && vector != null) {
                culture = culture ?? CultureInfo.CurrentCulture;
                // Each value is rounded to at most three decimals, so 1.23456 is shown as "1.235".
                // Reading that text back does not give the exact value.
                return string.Format(culture, "{0:0.###}{1} {2:0.###}", vector.X, culture.TextInfo.ListSeparator, vector.Y);
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }
    }
}
