/*
 * Asks Windows whether the running system meets a version, service-pack or product-type condition
 * by calling kernel32's VerifyVersionInfo. Each private test builds a fresh OSVersionInfoEx
 * holding only the values to compare. It then adds one condition per field to a 64-bit mask with
 * VerSetConditionMask and passes the struct, a TestMask set naming those fields and the mask to
 * VerifyVersionInfo, which compares them with the live system. The public Is... methods only
 * supply fixed numbers to these tests, while GetOSVersionInfoEx and CurrentOS read the version
 * instead of comparing it.
 */
using System;
using System.Runtime.InteropServices;

namespace SolviTo.WFCU.Utility
{

    public class WindowsVersionVerifier
    {
        [DllImport( "kernel32", EntryPoint = "GetVersionEx" )]
        public static extern bool Win32GetVersionEx( [In, Out]OSVersionInfoEx osv );

        /// <summary>
        /// Returns the mask with the condition for one field added, so callers must feed each
        /// result into the next call; a condition added to a discarded result is lost.
        /// </summary>
        [DllImport( "kernel32", EntryPoint = "VerSetConditionMask" )]
        public static extern ulong Win32VerSetConditionMask( [In]ulong ConditionMask, [In]uint TypeMask, [In]byte Condition );

        /// <summary>
        /// Returns true only when every field named in dwTypeMask passes its condition in
        /// dwlConditionMask; fields left out of dwTypeMask are ignored even if set in osv.
        /// </summary>
        [DllImport( "kernel32", EntryPoint = "VerifyVersionInfo" )]
        public static extern bool Win32VerifyVersionInfo( [In]OSVersionInfoEx osv, [In]uint dwTypeMask, ulong dwlConditionMask );

        // Modify ifdef __OSVERSIONINFOEX_DEFINED  - _WIN32_WINNT must be >= 0x0500 for OSVERSIONINFOEX structure

        [StructLayout( LayoutKind.Sequential )]
        public class OSVersionInfoEx
        {
            // The OSVersionInfoSize field must be set to Marshal.SizeOf(typeof(OSVersionInfoEx))
            public uint dwOSVersionInfoSize;
            public uint dwMajorVersion;
            public uint dwMinorVersion;
            public uint dwBuildNumber;
            public uint dwPlatformId;
            [MarshalAs( UnmanagedType.ByValTStr, SizeConst = 128 )]
            public string szCSDVersion;
            public short wServicePackMajor;
            public short wServicePackMinor;
            public short wSuiteMask;
            public byte wProductType;
            public byte wReserved;

            /// <summary>
            /// Runs on every construction, so each instance is ready to pass to GetVersionEx or
            /// VerifyVersionInfo without further setup.
            /// </summary>
            public OSVersionInfoEx()
            {
                // Marshal.SizeOf measures the marshalled layout, including the 128-character
                // inline szCSDVersion buffer, not the managed object size.
                this.dwOSVersionInfoSize = (uint)Marshal.SizeOf( this );
            }
        }

        /// <summary>
        /// Each value is a single bit, so several can be ORed into dwTypeMask, while one at a time
        /// selects the field for VerSetConditionMask.
        /// </summary>
        public enum TestMask : uint
        {
            Minor = 1,
            Major = 2,
            Build = 4,
            Platform = 8,
            SPMinor = 16,
            SPMajor = 32,
            SuiteName = 64,
            ProductType = 128
        }

        /// <summary>
        /// Comparison applied to one field, passed to VerSetConditionMask as its byte Condition
        /// argument.
        /// </summary>
        public enum ConditionMask : byte
        {
            Equal = 1,
            Greater = 2,
            GreaterOrEqual = 3,
            Less = 4,
            LessOrEqual = 5,
            And = 6,
            Or = 7
        }

        public enum ProductSuiteMask : uint
        {
            Server = 0x80000000,
            Workstation = 0x40000000,
            SmallBusiness = 0x00000001,
            Enterprise = 0x00000002,
            BackOffice = 0x00000004,
            Communications = 0x00000008,
            Terminal = 0x00000010,
            SmallBusinessRestricted = 0x00000020,
            EmbeddedNT = 0x00000040,
            DataCenter = 0x00000080,
            SingleUserTS = 0x00000100,
            Personal = 0x00000200,
            Blade = 0x00000400,
            Restricted = 0x00000800
        }

        public enum ProductTypeMask : uint
        {
            NTWorkstation = 0x0000001,
            DomainController = 0x0000002,
            Server = 0x0000003
        }

        // Current operating system
        private System.OperatingSystem m_osCurrent = Environment.OSVersion;

        /// <summary>
        /// Holds the value of Environment.OSVersion taken when this instance was created; it is not
        /// read again afterwards.
        /// </summary>
        public System.OperatingSystem CurrentOS
        {
            get
            {
                return m_osCurrent;
            }
        }

        // OSVersionInfoEx initialization routine
        public bool GetOSVersionInfoEx( out OSVersionInfoEx osv )
        {
            // Initialize the OSVersionInfoEx structure.s
            osv = new OSVersionInfoEx();
            // When the call returns false, osv holds only its size, and its version fields are
            // zero.
            return Win32GetVersionEx( osv );
        }

        /// <summary>
        /// Both fields use GreaterOrEqual, so the call asks whether the system is at least
        /// ulMajor.ulMinor.
        /// </summary>
        private bool TestOSVersion( uint ulMajor, uint ulMinor )
        {
            OSVersionInfoEx osvi = new OSVersionInfoEx();
            ulong dwlConditionMask = 0;
            TestMask dwTypeMask = TestMask.Major | TestMask.Minor;
            osvi.dwMajorVersion = ulMajor;
            osvi.dwMinorVersion = ulMinor;
            // Starts from 0, so the mask holds only the conditions added in this method.
            dwlConditionMask = Win32VerSetConditionMask( dwlConditionMask, (uint)TestMask.Major, (byte)ConditionMask.GreaterOrEqual );
            dwlConditionMask = Win32VerSetConditionMask( dwlConditionMask, (uint)TestMask.Minor, (byte)ConditionMask.GreaterOrEqual );
            return Win32VerifyVersionInfo( osvi, (uint)dwTypeMask, dwlConditionMask );
        }

        // Windows 2000 == 5.0
        public bool IsWindows2000OrGreater()
        {
            return TestOSVersion( 5, 0 );
        }

        // Windows XP == 5.1
        public bool IsWindowsXPOrGreater()
        {
            return TestOSVersion( 5, 1 );
        }

        // Windows Server 2003 == 5.2
        public bool IsWindowsServer2003OrGreater()
        {
            return TestOSVersion( 5, 2 );
        }

        /// <summary>
        /// Uses Equal, so of IsWorkstation, IsServer and IsDomainController at most one can be true
        /// on a given system.
        /// </summary>
        private bool TestOSProductType( ProductTypeMask ePT )
        {
            OSVersionInfoEx osvi = new OSVersionInfoEx();
            ulong dwlConditionMask = 0;
            TestMask dwTypeMask = TestMask.ProductType;
            // The enum is uint but the struct field is a byte; the values 1 to 3 fit without loss.
            osvi.wProductType = (byte)(uint)ePT;
            dwlConditionMask = Win32VerSetConditionMask( dwlConditionMask, (uint)TestMask.ProductType, (byte)ConditionMask.Equal );
            return Win32VerifyVersionInfo( osvi, (uint)dwTypeMask, dwlConditionMask );
        }

        public bool IsWorkstation()
        {
            return TestOSProductType( ProductTypeMask.NTWorkstation );
        }

        public bool IsServer()
        {
            return TestOSProductType( ProductTypeMask.Server );
        }

        public bool IsDomainController()
        {
            return TestOSProductType( ProductTypeMask.DomainController );
        }

        // Windows 2000 == 5.0
        public bool IsWindows2000ProSP4OrGreater()
        {
            return this.TestOSVersionAndSP( 5, 0, 4 );
        }

        // Windows XP == 5.1
        public bool IsWindowsXPSP1OrGreater()
        {
            return this.TestOSVersionAndSP( 5, 1, 1 ); 
        }

        public bool IsWindowsXPSP2OrGreater()
        {
            return this.TestOSVersionAndSP( 5, 1, 2 );
        }

        // Windows Server 2003 == 5.2
        public bool IsWindowsServer2003SP1OrGreater()
        {
            return this.TestOSVersionAndSP( 5, 2, 1 );
        }

        // Windows Vista == 6.0
        public bool IsWindowsVistaOrGreater()
        {
            return this.TestOSVersion( 6, 0 );
        }


        /// <summary>
        /// Adds the service pack major number to the version test; for example
        /// IsWindowsXPSP2OrGreater passes 5, 1, 2, so XP with service pack 1 fails and XP with
        /// service pack 2 passes.
        /// </summary>
        private bool TestOSVersionAndSP( uint ulMajor, uint ulMinor, short usSPMajor )
        {
            OSVersionInfoEx osvi = new OSVersionInfoEx();
            ulong dwlConditionMask = 0;
            TestMask dwTypeMask = TestMask.Major | TestMask.Minor | TestMask.SPMajor;
            osvi.dwMajorVersion = ulMajor;
            osvi.dwMinorVersion = ulMinor;
            // Only the major service pack number is compared, since SPMinor is not in dwTypeMask.
            osvi.wServicePackMajor = usSPMajor;
            dwlConditionMask = Win32VerSetConditionMask( dwlConditionMask, (uint)TestMask.Major, (byte)ConditionMask.GreaterOrEqual );
            dwlConditionMask = Win32VerSetConditionMask( dwlConditionMask, (uint)TestMask.Minor, (byte)ConditionMask.GreaterOrEqual );
            dwlConditionMask = Win32VerSetConditionMask( dwlConditionMask, (uint)TestMask.SPMajor, (byte)ConditionMask.GreaterOrEqual );
            return Win32VerifyVersionInfo( osvi, (uint)dwTypeMask, dwlConditionMask );
        }
    }
}
