/*
 * Selects what GetAclInformation fills; here only the size information is defined.
 */
namespace Win32Security
{
    public enum ACL_INFORMATION_CLASS
    {
        AclSizeInformation = 2
    }
}
