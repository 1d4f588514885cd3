/*
 * Lets a property grid show an axis as an expandable node: the axis itself displays as an empty
 * string, its sub-properties come from ExpandableObjectConverter, and InstanceDescriptor
 * conversion is refused while other requests go to the base converter.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.Globalization;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Needed to allow for the display of the subproperties for Axis objects, such as 
	/// AxisMagnitude, AxisPower, and AxisNatural.
	/// </summary>
	public class AxisConverter : ExpandableObjectConverter
	{
		
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType) 
		{
			if (destinationType == typeof(AxisBase)) 
			{
				return true;
			}
			if (destinationType == typeof(InstanceDescriptor)) 
			{
				// Answering false here stops callers that ask for an InstanceDescriptor from
				// getting the base converter's answer.
				return false;
			}
			return base.CanConvertTo(context, destinationType);
		}

		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType) 
		{
			if (sourceType == typeof(string)) 
			{
				return true;
			}
			return base.CanConvertFrom(context, sourceType);
		}


		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) 
		{
			if (destinationType == typeof(string) && value is AxisBase) 
			{
				// Any axis, whatever its type or settings, shows as blank text on its collapsed
				// row.
				return "";
			}
			else
			{
				return base.ConvertTo(context,culture,value,destinationType);
			}
		}

		
		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) 
		{
			return base.ConvertFrom(context,culture,value);
		}
	}
}
