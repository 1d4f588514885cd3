// Plain stand-in for System.Management.ManagementObjectSearcher. There is no WMI repository here, so a
// query finds no objects.
using System.Collections;
using System.Collections.Generic;

namespace System.Management
{
    /// <summary>
    /// Unlike the real WMI exception, this one derives from Exception directly, not
    /// SystemException.
    /// </summary>
    public class ManagementException : Exception
    {
        public ManagementException(string message) : base(message)
        {
        }
    }

    public class ManagementObjectSearcher
    {
        /// <summary>
        /// Both arguments are ignored here. The real searcher keeps them and runs the query in that
        /// scope on Get.
        /// </summary>
        public ManagementObjectSearcher(ManagementScope scope, RelatedObjectQuery query)
        {
        }

        public ManagementObjectCollection Get()
        {
            return new ManagementObjectCollection(new List<ManagementObject>());
        }
    }

    public class ManagementObjectCollection : IEnumerable
    {
        private readonly List<ManagementObject> objects;

        public ManagementObjectCollection(List<ManagementObject> objects)
        {
            this.objects = objects;
        }

        public int Count
        {
            get { return objects.Count; }
        }

        public IEnumerator GetEnumerator()
        {
            return objects.GetEnumerator();
        }
    }
}
