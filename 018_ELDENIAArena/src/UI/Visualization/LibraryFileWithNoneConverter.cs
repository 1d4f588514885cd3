using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// A LibraryFileConverter that also offers "&lt;None&gt;", which clears the file.
    /// </summary>
    public class LibraryFileWithNoneConverter : LibraryFileConverter
    {
        public const string NONE = "<None>";

        protected override List<string> GetValues(ITypeDescriptorContext context)
        {
            List<string> values = base.GetValues(context);
            values.Insert(0, NONE);
            return values;
        }
    }
}
