using System;
using System.Runtime.InteropServices;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// Win32 calls and structures the service uses to hear of removable drives being ejected:
    /// device notifications sent to the service's control handler, and a volume handle to register them for.
    /// </summary>
    internal static class Win32Service
    {
        /// <summary>
        /// The service status handle the device notifications go to; set by the service when it starts.
        /// </summary>
        public static IntPtr ServiceHandle = IntPtr.Zero;

        public const int DBT_DEVTYP_HANDLE = 0x00000006;
        public const int DEVICE_NOTIFY_SERVICE_HANDLE = 0x00000001;
        public static readonly IntPtr INVALID_HANDLE_VALUE = new IntPtr(-1);

        [StructLayout(LayoutKind.Sequential)]
        public struct DEV_BROADCAST_HANDLE
        {
            public int dbch_size;
            public int dbch_devicetype;
            public int dbch_reserved;
            public IntPtr dbch_handle;
            public IntPtr dbch_hdevnotify;
            public Guid dbch_eventguid;
            public int dbch_nameoffset;
            public byte dbch_data;
        }

        [Flags]
        public enum EFileAccess : uint
        {
            GenericRead = 0x80000000
        }

        [Flags]
        public enum EFileShare : uint
        {
            Read = 0x00000001,
            Write = 0x00000002
        }

        public enum ECreationDisposition : uint
        {
            OpenExisting = 3
        }

        [Flags]
        public enum EFileAttributes : uint
        {
            Normal = 0x00000080,
            FileFlagBackupSemantics = 0x02000000
        }

        [DllImport("user32.dll", SetLastError = true)]
        public static extern IntPtr RegisterDeviceNotification(IntPtr hRecipient, IntPtr notificationFilter, int flags);

        [DllImport("user32.dll", SetLastError = true)]
        public static extern bool UnregisterDeviceNotification(IntPtr handle);

        [DllImport("kernel32.dll", SetLastError = true, CharSet = CharSet.Unicode)]
        public static extern IntPtr CreateFile(string fileName, uint desiredAccess, uint shareMode, int securityAttributes,
                                               uint creationDisposition, uint flagsAndAttributes, int templateFile);

        [DllImport("kernel32.dll", SetLastError = true)]
        public static extern bool CloseHandle(IntPtr handle);
    }
}
