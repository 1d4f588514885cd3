using System;
using System.Runtime.InteropServices;
using System.Security.Permissions;

namespace Win32Security
{   
    /// <summary>
    /// Mirrors the absolute-format descriptor layout. Only SizeOf is used, to size the buffer that
    /// InitializeSecurityDescriptor fills.
    /// </summary>
    [StructLayout( LayoutKind.Sequential )]
    public struct SECURITY_DESCRIPTOR
    {
        byte Revision;
        byte Sbz1;
        SecurityDescriptorControlFlags Control;
        IntPtr Owner;
        IntPtr Group;
        IntPtr Sacl;
        IntPtr Dacl;
        public static readonly int SizeOf = Marshal.SizeOf( typeof( SECURITY_DESCRIPTOR ) );
    }
    [StructLayout( LayoutKind.Sequential )]
    public struct ACL
    {
        public AclRevision AclRevision;
        public byte Sbz1;
        public UInt16 AclSize;
        public UInt16 AceCount;
        public UInt16 Sbz2;
        public static readonly int SizeOf = Marshal.SizeOf( typeof( ACL ) );
    }
    [StructLayout( LayoutKind.Sequential )]
    public struct ACE_HEADER
    {
        public AceType AceType;
        public AceFlags AceFlags;
        public UInt16 AceSize;
        public static readonly int SizeOf = Marshal.SizeOf( typeof( ACE_HEADER ) );
    }

    /// <summary>
    /// The SID begins at SidStart and runs past the end of the struct. The real size of an ACE is
    /// therefore the AceSize in its header, not SizeOf.
    /// </summary>
    [StructLayout( LayoutKind.Sequential )]
    public struct ACCESS_ALLOWED_ACE
    {
        public static readonly int SizeOf;
        public static readonly int SidOffset;
        public static readonly int MaskOffset;
        /// <summary>
        /// Offsets are taken from the marshalled layout once, so raw reads and writes into ACE
        /// buffers follow any change in field order.
        /// </summary>
        static ACCESS_ALLOWED_ACE()
        {
            SizeOf = Marshal.SizeOf( typeof( ACCESS_ALLOWED_ACE ) );
            IntPtr offsetOfSidStart = Marshal.OffsetOf( typeof( ACCESS_ALLOWED_ACE ), "SidStart" );
            SidOffset = offsetOfSidStart.ToInt32();
            MaskOffset = Marshal.OffsetOf( typeof( ACCESS_ALLOWED_ACE ), "Mask" ).ToInt32();
        }
        public ACE_HEADER Header;
        public AccessMask Mask;
        public UInt32 SidStart;
    }

    [StructLayout( LayoutKind.Sequential )]
    public struct ACCESS_DENIED_ACE
    {
        public static readonly int SizeOf;
        public static readonly int SidOffset;
        public static readonly int MaskOffset;
        static ACCESS_DENIED_ACE()
        {
            SizeOf = Marshal.SizeOf( typeof( ACCESS_DENIED_ACE ) );
            IntPtr offsetOfSidStart = Marshal.OffsetOf( typeof( ACCESS_DENIED_ACE ), "SidStart" );
            SidOffset = offsetOfSidStart.ToInt32();
            MaskOffset = Marshal.OffsetOf( typeof( ACCESS_ALLOWED_ACE ), "Mask" ).ToInt32(); // note: grabbing offset on ALLOWED instead of DENIED
        }
        public ACE_HEADER Header;
        public AccessMask Mask;
        public UInt32 SidStart;
    }

    [StructLayout( LayoutKind.Sequential )]
    public struct ACL_SIZE_INFORMATION
    {
        public UInt32 AceCount;
        public UInt32 AclBytesInUse;
        public UInt32 AclBytesFree;
        public static readonly int SizeOf = Marshal.SizeOf( typeof( ACL_SIZE_INFORMATION ) );
    }

    /// <summary>
    /// Service access helpers
    /// </summary>
    internal class Helpers
    {
        private const uint ACL_REVISION = 2;
        private const uint SID_BUFFER_SIZE = 128;

        /// <summary>
        /// Allocates memory from unmanaged memory of the process
        /// </summary>
        /// <param name="size">The required size of the allocation</param>
        /// <returns>A pointer to the allocated memory</returns>
        /// <remarks>memory allocated by this function must be freed by Marshal.FreeHGlobal</remarks>
        static IntPtr AllocBufferUM( int size )
        {
            IntPtr ret = Marshal.AllocHGlobal( size );
            Win32.CheckResult( ret );
            return ret;
        }
            
        /// <summary>
        /// Allocates memory from unmanaged memory of the process
        /// </summary>
        /// <param name="size">The required size of the allocation</param>
        /// <returns>A pointer to the allocated memory</returns>
        /// <remarks>memory allocated by this function must be freed by Marshal.FreeHGlobal</remarks>
        static IntPtr AllocBufferUM( IntPtr size )
        {
            IntPtr ret = Marshal.AllocHGlobal( size );
            Win32.CheckResult( ret );
            return ret;
        }

        /// <summary>
        /// Updates the supplied Service Control Manager Security Descriptor with the 
        ///  supplied access rights granted to the account identified by sidBytes
        /// </summary>
        /// <param name="sd">A byte array containing the self-relative format security descriptor to update</param>
        /// <param name="sidBytes">A byte array containing the Binary Security Identifier (SID) for the account to grant the access rights to</param>
        /// <param name="flags">An UNSIGNED 32-bit number representing a set of 32 bit flags representing specific access rights on the service</param>
        /// <returns>The updated self-relative security descriptor</returns>
        public static byte[] UpdateSDWithAccessACE( byte[] sd, byte[] sidBytes, uint flags )
        {
            // Builds a new descriptor instead of editing sd in place. Owner, group and SACL are
            // carried over, the DACL is rebuilt with the change, and the result is packed back
            // into self-relative bytes. Any failure is rethrown wrapped in one Exception.
            try
            {
                int err;
                IntPtr pSd = AllocBufferUM( sd.Length );
                Marshal.Copy( sd, 0, pSd, sd.Length );
                IntPtr pSid = AllocBufferUM( sidBytes.Length );
                Marshal.Copy( sidBytes, 0, pSid, sidBytes.Length );
                // The SID is checked before any descriptor work, so a malformed sidBytes fails
                // early with ArgumentException, wrapped by the catch below.
                if ( Win32.IsValidSid( pSid ) != 1 )
                    throw new System.ArgumentException( "Account Security Identifier (SID) is not in a valid format" );
                IntPtr pSd2 = AllocBufferUM( SECURITY_DESCRIPTOR.SizeOf ); // allocating memory for new security descriptor
                err = Win32.InitializeSecurityDescriptor( pSd2, (uint)SecurityDescriptorRevision.Revision1 );
                Win32.CheckResult( err );
                // NOTE: there is no group in non domain environments
                //       we populate the ACL only and then grab the security descriptor with the revised permissions
                IntPtr pOwner, pGroup, pSacl;
                Int32 ownerDefaulted, groupDefaulted, saclPresent, daclPresent, saclDefaulted;
                uint ownerDefaulted2;
                ushort secDescControl;
                // The owner, group, SACL and DACL pointers point into pSd. pSd must stay allocated
                // until MakeSelfRelativeSD has copied their contents into pSd3.
                err = Win32.GetSecurityDescriptorOwner( pSd, out pOwner, out  ownerDefaulted );
                Win32.CheckResult( err );
                err = Win32.SetSecurityDescriptorOwner( pSd2, pOwner, ownerDefaulted );
                Win32.CheckResult( err );
                err = Win32.GetSecurityDescriptorGroup( pSd, out pGroup, out groupDefaulted );
                Win32.CheckResult( err );
                err = Win32.SetSecurityDescriptorGroup( pSd2, pGroup, groupDefaulted );
                Win32.CheckResult( err );
                err = Win32.GetSecurityDescriptorControl( pSd, out  secDescControl, out  ownerDefaulted2 );
                Win32.CheckResult( err );
                pSacl = (IntPtr)0;
                err = Win32.GetSecurityDescriptorSacl( pSd, out saclPresent, ref pSacl, out saclDefaulted );
                Win32.CheckResult( err );
                err = Win32.SetSecurityDescriptorSacl( pSd2, saclPresent, pSacl, saclDefaulted );
                IntPtr oldDacl = (IntPtr)0;
                err = Win32.GetSecurityDescriptorDacl( pSd, out daclPresent, ref oldDacl, out saclDefaulted );
                Win32.CheckResult( err );
                IntPtr pAclInfo = AllocBufferUM( ACL_SIZE_INFORMATION.SizeOf );
                err = Win32.GetAclInformation( oldDacl, pAclInfo, (uint)ACL_SIZE_INFORMATION.SizeOf, ACL_INFORMATION_CLASS.AclSizeInformation );
                Win32.CheckResult( err );
                ACL_SIZE_INFORMATION aclInfo = (ACL_SIZE_INFORMATION)Marshal.PtrToStructure( pAclInfo, typeof( ACL_SIZE_INFORMATION ) );
                ACCESS_ALLOWED_ACE newAce = new ACCESS_ALLOWED_ACE();
                // SidStart already overlaps the first four bytes of the SID, so this size is four
                // bytes more than header, mask and SID alone.
                UInt16 newAceSize = (UInt16)( Marshal.SizeOf( typeof( ACCESS_ALLOWED_ACE ) ) + sidBytes.Length );
                newAce.Header.AceType = AceType.ACCESS_ALLOWED_ACE_TYPE;
                newAce.Header.AceSize = newAceSize;
                newAce.Header.AceFlags = (AceFlags)0;
                newAce.Mask = (AccessMask)flags;
                IntPtr pNewAce = AllocBufferUM( newAceSize );
                Marshal.StructureToPtr( newAce, pNewAce, false );
                // The SID is written over SidStart and past the end of the struct, which is why
                // the buffer was sized with the SID length added.
                Marshal.Copy( sidBytes, 0, (IntPtr)( pNewAce.ToInt64() + ACCESS_ALLOWED_ACE.SidOffset ), sidBytes.Length );
                // Bytes already used by the old DACL plus one new ACE, e.g. 80 in use plus a
                // 44-byte ACE gives 124. Merged ACEs keep their size and skipped ones only free
                // space, so this is enough in every branch.
                IntPtr newDaclSize = (IntPtr)( aclInfo.AclBytesInUse + (uint)newAce.Header.AceSize );
                IntPtr pNewDacl = AllocBufferUM( newDaclSize );
                err = Win32.InitializeAcl( pNewDacl, (uint)newDaclSize.ToInt32(), ACL_REVISION );
                Win32.CheckResult( err );
                bool ace_updated = false;
                bool anyAces = false;
                // ACEs begin immediately after the ACL header.
                IntPtr pAce = (IntPtr)( oldDacl.ToInt64() + ACL.SizeOf );
                for ( uint index = 0; index < aclInfo.AceCount; index++ )
                {
                    ACE oldAce = (ACE)Marshal.PtrToStructure( pAce, typeof( ACE ) );
                    anyAces = true;
                    IntPtr pSid2 = (IntPtr)( pAce.ToInt64() + ACCESS_ALLOWED_ACE.SidOffset );
                    if ( Win32.EqualSid( pSid, pSid2 ) == 1 )
                    {
                        switch ( oldAce.Header.AceType )
                        {
                            case AceType.ACCESS_ALLOWED_ACE_TYPE:
                                // The merged mask is written into the old DACL inside pSd, before
                                // AddAce copies the ACE. The new DACL therefore receives the
                                // merged mask, e.g. 0x0001 | 0x0014 = 0x0015, and no new ACE is
                                // appended.
                                uint oldMask = (uint)Marshal.ReadInt32( pAce, ACCESS_ALLOWED_ACE.MaskOffset );
                                oldMask = oldMask | flags;
                                Marshal.WriteInt32( pAce, ACCESS_ALLOWED_ACE.MaskOffset, (int)oldMask );
                                ace_updated = true;
                                break;
                            case AceType.ACCESS_DENIED_ACE_TYPE:
                                // e.g. a denied mask of 0x00FF with flags 0x0015 becomes 0x00FF &
                                // ~0x0014 = 0x00EB. Bit 1 stays set even though it is in flags.
                                oldMask = (uint)Marshal.ReadInt32( pAce, ACCESS_DENIED_ACE.MaskOffset );
                                oldMask = oldMask & ( ~flags | 1u ); // the lowest access bit is never cleared
                                Marshal.WriteInt32( pAce, ACCESS_DENIED_ACE.MaskOffset, (int)oldMask );
                                if ( oldMask == 1u )
                                    // only the lowest access bit is left denied, so
                                    //  we skip this ace and effectively omit it
                                    //  from the output alltogether
                                {
                                    anyAces = false;
                                }
                                break;
                        }
                    }
                    if ( anyAces )
                    {
                        err = Win32.AddAce( pNewDacl, ACL_REVISION, index, pAce, (uint)oldAce.Header.AceSize );
                        Win32.CheckResult( err );
                    }
                    pAce = (IntPtr)( pAce.ToInt64() + oldAce.Header.AceSize ); // adding ace size instead of sizeof 
                    // because its possible to have different size aces
                }
                if ( !ace_updated ) // a new ACE is appended, otherwise its already included
                {
                    err = Win32.AddAce( pNewDacl, ACL_REVISION, aclInfo.AceCount, pNewAce, (uint)newAce.Header.AceSize );
                    Win32.CheckResult( err );
                }
                err = Win32.SetSecurityDescriptorDacl( pSd2, daclPresent, pNewDacl, saclDefaulted ); // using defaulted value from the original security descriptor
                Win32.CheckResult( err );
                // pSd2 is in absolute format and points into pSd and pNewDacl. MakeSelfRelativeSD
                // packs everything into one contiguous buffer so it can be returned as bytes.
                uint sd2Length = Win32.GetSecurityDescriptorLength( pSd2 );
                IntPtr pSd3 = AllocBufferUM( (int)sd2Length );
                err = Win32.MakeSelfRelativeSD( pSd2, pSd3, ref sd2Length );
                Win32.CheckResult( err );
                byte[] verifiedSd = new byte[(int)sd2Length];
                Marshal.Copy( pSd3, verifiedSd, 0, (int)sd2Length );
                // ready to return normally output, now we need to clean up and check for memory leaks
                Marshal.FreeHGlobal( pSd );
                Marshal.FreeHGlobal( pSid );
                Marshal.FreeHGlobal( pSd2 );
                Marshal.FreeHGlobal( pAclInfo );
                Marshal.FreeHGlobal( pNewAce );
                Marshal.FreeHGlobal( pNewDacl );
                Marshal.FreeHGlobal( pSd3 );
                return verifiedSd;
            }
            catch ( Exception e )
            {
                Exception exc = new Exception( "Error constructing security Descriptor ", e );
                throw exc;
            }
        }

        /// <summary>
        /// Returns the Anonymous Logon (well-known) Security Identifier.
        /// </summary>
        /// <returns>An array of bytes containing a Logon Security Identifier for external use</returns>
        public static byte[] LookupAnonymousSid()
        {
            // CreateWellKnownSid reduces the length to the actual SID size. The returned array
            // then holds only the SID, not the whole 128-byte buffer.
            uint ConstantSidLength = SID_BUFFER_SIZE;
            IntPtr sid = AllocBufferUM( (int)SID_BUFFER_SIZE );
            Win32.CreateWellKnownSid( WELL_KNOWN_SID_TYPE.WinAnonymousSid, System.IntPtr.Zero, sid, ref ConstantSidLength );
            byte[] bSid = new byte[ConstantSidLength];
            Marshal.Copy( sid, bSid, 0, (int)ConstantSidLength );
            Marshal.FreeHGlobal( sid );
            return bSid;
        }
        /// <summary>
        /// Looks up the binary Security Identifier for an account
        /// </summary>
        /// <param name="userName">The name of the account to lookup on the system</param>
        /// <param name="machineName">The machine name to lookup on, or null to mean the local machine</param>
        /// <returns>An array of bytes representing the binary Security Identifier for the account</returns>
        public static byte[] LookupSid( string userName, string machineName )
        {
            
            // The first call passes null buffers and zero sizes only to learn the required sizes.
            // ERROR_INSUFFICIENT_BUFFER is the expected outcome.
            uint cchRefDomainName = 0;// buffer size for domain name
            uint SidLength = 0;// buffer size for binary SID
            SID_NAME_USE accountType;
            int err = Win32.LookupAccountName(
                machineName,
                userName,
                IntPtr.Zero,
                ref SidLength,
                IntPtr.Zero,
                ref cchRefDomainName,
                out accountType );
            switch ( Win32.GetLastError() )
            {
                case 0:
                    throw new System.InvalidOperationException( "Unexpected return code from Win32 LookupAccountName function" );
                case Win32.ERROR_INSUFFICIENT_BUFFER: // use the proper buffer size and call again
                    cchRefDomainName = cchRefDomainName * 2;
                    char[] szRefDomainName = new char[cchRefDomainName];
                    byte[] boundary = new byte[SidLength];
                    IntPtr pszRefDomainName = AllocBufferUM( (int)cchRefDomainName );
                    IntPtr pBoundary = AllocBufferUM( (int)SidLength );
                    err = Win32.LookupAccountName(
                        machineName,
                        userName,
                        pBoundary,
                        ref SidLength,
                        pszRefDomainName,
                        ref cchRefDomainName,
                        out accountType );
                    Win32.CheckResult( err );
                    try
                    {
                        Marshal.Copy( pszRefDomainName, szRefDomainName, 0, (int)cchRefDomainName );
                        Marshal.Copy( pBoundary, boundary, 0, (int)SidLength );
                        Marshal.FreeHGlobal( pszRefDomainName );
                        Marshal.FreeHGlobal( pBoundary );
                    }
                    catch ( Exception e )
                    {
                        Exception exc = new Exception( string.Format( "Error discovering SID for the {0} account", userName ), e );
                        throw exc;
                    }
                    // The array is exactly SidLength bytes, as reported by the second call. The
                    // domain name is read but not returned.
                    return boundary;
                // Any other error from the sizing call, such as an account name that does not
                // resolve, is passed to ThrowLastError.
                default:
                    Win32.ThrowLastError();
                    return null;
            }
        }
    }
}
