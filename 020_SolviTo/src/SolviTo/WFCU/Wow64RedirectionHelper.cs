using System;
using System.Runtime.InteropServices;
using System.Management;

namespace SolviTo.WFCU
{

    /// <summary>
    /// @class: Wow64RedirectionHelper
    /// 
    /// @brief: Provides utility functions to help in 64 bit OS support
    /// </summary>
    public static class Wow64RedirectionHelper
    {
        /// <summary>
        /// Turns off file system redirection for the calling thread so a 32-bit process reaches the
        /// native 64-bit system folders; the previous state is written to ptr and must be passed
        /// back to the revert call.
        /// </summary>
        [DllImport("Kernel32.dll", SetLastError = true, CharSet = CharSet.Auto)]
        public static extern bool Wow64DisableWow64FsRedirection(ref IntPtr ptr);

        [DllImport("Kernel32.dll", SetLastError = true, CharSet = CharSet.Auto)]
        public static extern bool Wow64RevertWow64FsRedirection(System.IntPtr ptr);

        /// <summary>
        /// @brief: Returns true if the operating system is 64 bit i.e. x64
        /// </summary>
        private static bool Is64BitOSInternal()
        {
            ConnectionOptions options = new ConnectionOptions();
            ManagementScope scope = new ManagementScope(@"\\localhost", options);
            ObjectQuery query = new ObjectQuery("select AddressWidth from Win32_Processor");
            ManagementObjectSearcher searcher = new ManagementObjectSearcher(scope, query);
            ManagementObjectCollection collection = searcher.Get();

            string strAddrWidth = null;

            // On machines with several processors the last one enumerated wins; an empty result
            // leaves strAddrWidth null and the Equals call throws.
            foreach (ManagementObject cObject in collection)
            {
                strAddrWidth = cObject["AddressWidth"].ToString();
            }
            // Address width of 64 indicates x64 bit processor (OS)
            return strAddrWidth.Equals("64"); 
        }

        /// <summary>
        /// Evaluated once by the static initializer, so the WMI query runs only on first use of the
        /// class and any failure surfaces as a TypeInitializationException.
        /// </summary>
        private static bool m_bIs64BitOS = Is64BitOSInternal();
        /// <summary>
        /// @brief: Returns the 64 bit state of the Operating System Is64BitOSInternal() 
        /// gets called once when this class is initialized
        /// </summary>
        public static bool Is64BitOS()
        {
            return m_bIs64BitOS;
        }
    }
}
