// Plain stand-in for the WMI object classes of System.Management: an object is its class name and
// named property values.
using System.Collections.Generic;

namespace System.Management
{
    /// <summary>
    /// Properties live in a case-insensitive dictionary. Reading or writing through the indexer a
    /// name never added with Add raises ManagementException, and Add on an existing name replaces
    /// it.
    /// </summary>
    public class ManagementBaseObject
    {
        private readonly PropertyDataCollection properties = new PropertyDataCollection();

        public ManagementBaseObject(string className)
        {
            ClassPath = new ManagementPath(className);
        }

        public ManagementPath ClassPath { get; private set; }

        public PropertyDataCollection Properties
        {
            get { return properties; }
        }

        public object this[string propertyName]
        {
            get { return properties[propertyName].Value; }
            set { properties[propertyName].Value = value; }
        }
    }

    public class ManagementObject : ManagementBaseObject
    {
        public ManagementObject(string className) : base(className)
        {
        }
    }

    public class ManagementPath
    {
        public ManagementPath(string className)
        {
            ClassName = className;
        }

        public string ClassName { get; private set; }
    }

    public class PropertyData
    {
        public PropertyData(string name)
        {
            Name = name;
        }

        public string Name { get; private set; }
        public object Value { get; set; }
    }

    public class PropertyDataCollection
    {
        private readonly Dictionary<string, PropertyData> items = new Dictionary<string, PropertyData>(StringComparer.OrdinalIgnoreCase);

        public PropertyData this[string propertyName]
        {
            get
            {
                PropertyData data;
                if (!items.TryGetValue(propertyName, out data))
                {
                    throw new ManagementException("Not found");
                }
                return data;
            }
        }

        public void Add(string propertyName, object value)
        {
            items[propertyName] = new PropertyData(propertyName) { Value = value };
        }
    }
}
