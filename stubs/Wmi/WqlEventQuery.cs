// Plain stand-in for System.Management.WqlEventQuery: holds the query parts; no WMI here to run it.
namespace System.Management
{
    public class WqlEventQuery
    {
        public string EventClassName { get; set; }
        public TimeSpan WithinInterval { get; set; }
        public string Condition { get; set; }
    }
}
