/*
 * ACL revision as a one-byte value, the width of an ACL header field.
 */
namespace Win32Security
{
    public enum AclRevision : byte
    {
    }
}
