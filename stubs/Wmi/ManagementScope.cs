// Plain stand-in for System.Management.ManagementScope (WMI namespace), which Mono does not implement.
namespace System.Management
{
    public class ManagementScope
    {
        private readonly ConnectionOptions options = new ConnectionOptions();

        public ManagementScope(string path)
        {
            Path = path;
        }

        public string Path { get; private set; }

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
