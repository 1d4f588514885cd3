using System;
using System.ComponentModel;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// Offers the state names of the style class of an IPreviewStatePropertyOwner as the values of its
    /// preview state.
    /// </summary>
    public class PreviewStatePropertyConverter : StringConverter
    {
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
        {
            return true;
        }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            IPreviewStatePropertyOwner owner = context == null ? null : context.Instance as IPreviewStatePropertyOwner;
            string[] names = owner == null ? null : owner.GetStateNames();
            return names == null ? null : new StandardValuesCollection(names);
        }
    }
}
