using System;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// What a LibraryFileConverter offers for a property: library resources of one type (with one of
    /// the given extensions, when any are given) and, with browse set, the entries that open the
    /// file and library browsers.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class LibraryFileConverterParametersAttribute : Attribute
    {
        private ResourceType m_resourceType;
        private bool m_browse;
        private string[] m_extensions;

        public LibraryFileConverterParametersAttribute(ResourceType resourceType)
            : this(resourceType, true)
        {
        }

        public LibraryFileConverterParametersAttribute(ResourceType resourceType, bool browse, params string[] extensions)
        {
            m_resourceType = resourceType;
            m_browse = browse;
            m_extensions = extensions ?? new string[0];
        }

        public ResourceType ResourceType
        {
            get { return m_resourceType; }
        }

        public bool Browse
        {
            get { return m_browse; }
        }

        public string[] Extensions
        {
            get { return m_extensions; }
        }
    }
}
