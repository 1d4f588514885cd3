/*
 * Control bits of a security descriptor, matching GetSecurityDescriptorControl's ushort.
 */
namespace Win32Security
{
    public enum SecurityDescriptorControlFlags : ushort
    {
    }
}
