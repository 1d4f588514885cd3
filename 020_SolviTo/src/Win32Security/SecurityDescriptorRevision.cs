/*
 * Its one member, 1, is a revision for InitializeSecurityDescriptor's uint argument, after a cast.
 */
namespace Win32Security
{
    public enum SecurityDescriptorRevision : uint
    {
        Revision1 = 1
    }
}
