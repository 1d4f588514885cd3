using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.Drawing.Drawing2D;
using System.Globalization;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Type converter for the PropertyPageEnabler class, which converts property page
	/// objects to human readable text, as well as converting text to underlying object type.
	/// </summary>
	public class PropertyPageEnablerConverter:ExpandableObjectConverter
	{
		/// <summary>
		/// Used to convert the PropertyPageEnabler object to human readable text, or
		/// to instruct the code to create a constructor in order to deserialize the 
		/// object.
		/// </summary>
		public override bool CanConvertTo (ITypeDescriptorContext context, Type destinationType)
		{
			if (destinationType == typeof(PropertyPageEnabler))
				return true;
			// Returning false means the designer is never given a constructor expression for this
			// object.
			if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
				return false;
			return base.CanConvertTo(context, destinationType);
		}

		/// <summary>
		/// Used to convert data of human readable text to PropertyPageEnabler 
		/// objects, or to create a constructor for deserialization.
		/// </summary>
		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
			// Strings are reported as convertible, but ConvertFrom passes the value straight to
			// the base converter.
			if (sourceType == typeof(string))
				return true;
			return base.CanConvertFrom(context,sourceType);
		}

		/// <summary>
		/// Used to convert the PropertyPageEnabler object to human readable text.
		/// </summary>
		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType) 
		{
			// An empty string leaves the collapsed grid row blank. The individual flags appear
			// when the node is expanded.
			if (destinationType == typeof(string) && value is PropertyPageEnabler )
					return "";
			return base.ConvertTo(context, culture, value, destinationType);
		}

		/// <summary>
		/// Used to convert human readable text data to the PropertyPageEnabler object.
		/// </summary>
		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) 
		{
			return base.ConvertFrom(context, culture, value);
		}
	}
}
