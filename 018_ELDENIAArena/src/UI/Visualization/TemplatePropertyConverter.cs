using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Collections.Generic;
using ELDENIA.Arena.UI.Infrastructure;
using ELDENIA.DataStore.Common.AccessLayer;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// Type converter offering the list of style templates of a scene node.
    /// </summary>
    public class TemplatePropertyConverter : TypeConverter
    {
        /// <summary>
        /// Suffix for creating name and caption of created template object.
        /// </summary>
        public const string SUFFIX_STYLE = " Style";
        /// <summary>
        /// Text has to be located in standart value collection to be able to create new styles for object.
        /// </summary>
        public const string LABEL_ADD_NEW_TEMPLATE = "<create new style class>";

        public TemplatePropertyConverter()
        {
        }

        // Indicates whether this object supports a standard set of values that it can convert from a specified context.
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        // Returns a collection of standard values from the default context for the Windows Forms editor. 
        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            try
            {
                // Anything else gets null. A null context or a failing list is rethrown as a plain
                // Exception carrying only the message.
                if (context.Instance is ISceneNodeTemplateReferent)
                {
                    IList templatesList = ((ISceneNodeTemplateReferent)context.Instance).GetTemplatesList();
                    
                    // The create-new entry goes first so it heads the drop-down. It is inserted
                    // into whatever list GetTemplatesList returns.
                    templatesList.Insert(0, LABEL_ADD_NEW_TEMPLATE);

                    return new TypeConverter.StandardValuesCollection(templatesList);
                }
            }
            catch(Exception Ex)
            {
                throw new Exception("Internal error in GetStandardValues method:" + Ex.Message);
            }
            return null;
        }
	
        // Indicates whether this converter can convert an object in the given source type to the native type of the converter 
        // using the context.
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType) 
        {
            if (sourceType == typeof(string)) 
            {
                return true;
            }
            return base.CanConvertFrom(context, sourceType);
        }

        // Converts the given value to the type of this converter.
        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, 
                                           object value) 
        {
            // Strings, including LABEL_ADD_NEW_TEMPLATE, pass through unchanged, so the receiver
            // must recognise the label. A null value throws here.
            if (value.GetType() == typeof(string))
                return value;
            return base.ConvertFrom(context, culture, value);
        }   

        // Indicates whether the standard values are an exclusive list.
        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context) 
        {
            // Only listed values are accepted, so a new style can be requested only through the
            // label entry.
            return true;
        }   
    }
}
