/*
 * Fills a property grid drop-down for a file property. Two browse entries come first unless the
 * property's parameters turn them off, followed by the names of matching graphic resources in the
 * current document's library. GetValues reads the LibraryFileConverterParametersAttribute from the
 * property being edited, filters by resource type and extension, and sorts only the resource
 * names, so the browse entries stay on top.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Services;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// Offers, for a graphic file property, "&lt;Browse folders...&gt;" and "&lt;Browse library...&gt;"
    /// (which the property setters answer with the file and library browsers) followed by the names of
    /// the document library's resources that fit the property's LibraryFileConverterParameters.
    /// </summary>
    public class LibraryFileConverter : StringConverter
    {
        public const string BROWSE_FOLDERS = "<Browse folders...>";
        public const string BROWSE_LIBRARY = "<Browse library...>";

        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
        {
            // Exclusive values make the grid offer the list only, with no free typing.
            return true;
        }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            return new StandardValuesCollection(GetValues(context));
        }

        protected virtual List<string> GetValues(ITypeDescriptorContext context)
        {
            LibraryFileConverterParametersAttribute parameters = context == null || context.PropertyDescriptor == null ? null :
                context.PropertyDescriptor.Attributes[typeof(LibraryFileConverterParametersAttribute)] as LibraryFileConverterParametersAttribute;
            List<string> values = new List<string>();
            // A property without the attribute gets both browse entries and every graphic
            // resource, unfiltered.
            if (parameters == null || parameters.Browse)
            {
                values.Add(BROWSE_FOLDERS);
                values.Add(BROWSE_LIBRARY);
            }
            Library library = GetLibrary();
            if (library != null)
            {
                List<string> names = new List<string>();
                foreach (ResourceFile res in library.GraphicResources)
                {
                    if (parameters != null && (res.Type != parameters.ResourceType || !HasExtension(res.Name, parameters.Extensions)))
                        continue;
                    names.Add(res.Name);
                }
                // Sorted case-insensitively in the current culture, so "ball.png" comes before
                // "Crate.png".
                names.Sort(StringComparer.CurrentCultureIgnoreCase);
                values.AddRange(names);
            }
            return values;
        }

        private static bool HasExtension(string name, string[] extensions)
        {
            // An empty extension list accepts every name.
            if (extensions.Length == 0)
                return true;
            // GetExtension keeps the dot and the result is lowercased, so the list must hold
            // lowercase extensions with a dot. Example: "Tree.PNG" gives ".png", which matches
            // ".png" but never "png" or ".PNG".
            string ext = Path.GetExtension(name).ToLowerInvariant();
            return Array.IndexOf(extensions, ext) >= 0;
        }

        private static Library GetLibrary()
        {
            // Any missing link (no service instance, a port of another type, or a root that is not
            // a BCVisualization) gives a null library, and the list then holds no resource names.
            DataAccessPort port = CDataAccessServiceProvider.Instance == null ? null : CDataAccessServiceProvider.Instance.DocumentPort as DataAccessPort;
            BCVisualization root = port == null ? null : port.DocumentRoot as BCVisualization;
            return root == null ? null : root.Data.Library;
        }
    }
}
