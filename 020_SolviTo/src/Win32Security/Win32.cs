/*
 * Declares advapi32 functions for building and reading security descriptors, ACLs and SIDs. Each
 * one sets SetLastError, so its Win32 error code survives until Marshal.GetLastWin32Error reads
 * it. Most return a Win32 BOOL as an int, with zero meaning failure. CheckResult(int) turns that
 * zero into a Win32Exception with the saved code, while CheckResult(IntPtr) treats a null pointer
 * as an allocation failure.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace Win32Security
{
    /// <summary>
    /// advapi32 security-descriptor functions and the error handling around them.
    /// </summary>
    internal static class Win32
    {
        /// <summary>
        /// A call to MakeSelfRelativeSD, CreateWellKnownSid or LookupAccountName with a buffer that
        /// is too small leaves this code and writes back the size it needs, so the call can be
        /// retried.
        /// </summary>
        public const int ERROR_INSUFFICIENT_BUFFER = 122;

        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int IsValidSid( IntPtr pSid );

        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int InitializeSecurityDescriptor( IntPtr pSecurityDescriptor, uint dwRevision );

        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int GetSecurityDescriptorOwner( IntPtr pSecurityDescriptor, out IntPtr pOwner, out Int32 lpbOwnerDefaulted );

        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int SetSecurityDescriptorOwner( IntPtr pSecurityDescriptor, IntPtr pOwner, Int32 bOwnerDefaulted );

        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int GetSecurityDescriptorGroup( IntPtr pSecurityDescriptor, out IntPtr pGroup, out Int32 lpbGroupDefaulted );

        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int SetSecurityDescriptorGroup( IntPtr pSecurityDescriptor, IntPtr pGroup, Int32 bGroupDefaulted );

        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int GetSecurityDescriptorControl( IntPtr pSecurityDescriptor, out ushort pControl, out uint lpdwRevision );

        /// <summary>
        /// pSacl is ref, not out, so the caller's value is kept when no pointer is written; read
        /// lpbSaclPresent before using it.
        /// </summary>
        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int GetSecurityDescriptorSacl( IntPtr pSecurityDescriptor, out Int32 lpbSaclPresent, ref IntPtr pSacl, out Int32 lpbSaclDefaulted );

        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int SetSecurityDescriptorSacl( IntPtr pSecurityDescriptor, Int32 bSaclPresent, IntPtr pSacl, Int32 bSaclDefaulted );

        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int GetSecurityDescriptorDacl( IntPtr pSecurityDescriptor, out Int32 lpbDaclPresent, ref IntPtr pDacl, out Int32 lpbDaclDefaulted );

        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int SetSecurityDescriptorDacl( IntPtr pSecurityDescriptor, Int32 bDaclPresent, IntPtr pDacl, Int32 bDaclDefaulted );

        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int GetAclInformation( IntPtr pAcl, IntPtr pAclInformation, uint nAclInformationLength, ACL_INFORMATION_CLASS dwAclInformationClass );

        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int InitializeAcl( IntPtr pAcl, uint nAclLength, uint dwAclRevision );

        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int AddAce( IntPtr pAcl, uint dwAceRevision, uint dwStartingAceIndex, IntPtr pAceList, uint nAceListLength );

        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int EqualSid( IntPtr pSid1, IntPtr pSid2 );

        /// <summary>
        /// Returns a byte count rather than a BOOL, so CheckResult does not fit it.
        /// </summary>
        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern uint GetSecurityDescriptorLength( IntPtr pSecurityDescriptor );

        /// <summary>
        /// lpdwBufferLength carries the buffer size in and, on ERROR_INSUFFICIENT_BUFFER, the
        /// needed size out.
        /// </summary>
        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int MakeSelfRelativeSD( IntPtr pAbsoluteSecurityDescriptor, IntPtr pSelfRelativeSecurityDescriptor, ref uint lpdwBufferLength );

        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int CreateWellKnownSid( WELL_KNOWN_SID_TYPE WellKnownSidType, IntPtr DomainSid, IntPtr pSid, ref uint cbSid );

        /// <summary>
        /// ReferencedDomainName is a raw pointer, so the caller allocates it and gives its size in
        /// characters through cchReferencedDomainName.
        /// </summary>
        [DllImport( "advapi32.dll", SetLastError = true )]
        public static extern int LookupAccountName( string lpSystemName, string lpAccountName, IntPtr Sid, ref uint cbSid,
            IntPtr ReferencedDomainName, ref uint cchReferencedDomainName, out SID_NAME_USE peUse );

        /// <summary>
        /// Must run right after the import it checks, because any later SetLastError call
        /// overwrites the saved code.
        /// </summary>
        public static int GetLastError()
        {
            return Marshal.GetLastWin32Error();
        }

        public static void ThrowLastError()
        {
            throw new Win32Exception( Marshal.GetLastWin32Error() );
        }

        public static void CheckResult( int result )
        {
            if( result == 0 )
                ThrowLastError();
        }

        /// <summary>
        /// A zero pointer counts as running out of memory rather than as a Win32 error.
        /// </summary>
        public static void CheckResult( IntPtr result )
        {
            if( result == IntPtr.Zero )
                throw new OutOfMemoryException();
        }
    }
}
