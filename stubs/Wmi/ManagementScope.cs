// Plain stand-in for System.Management.ManagementScope (WMI namespace), which Mono does not implement.
namespace System.Management
{
    public class ManagementScope
    {
        private readonly ConnectionOptions options = new ConnectionOptions();

        public ManagementScope(string path)
        {
        }

        public ConnectionOptions Options
        {
            get { return options; }
        }
    }

    public class ConnectionOptions
    {
        public bool EnablePrivileges { get; set; }
    }
}
