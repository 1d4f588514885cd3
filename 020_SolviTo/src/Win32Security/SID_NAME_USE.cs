/*
 * Account kind that LookupAccountName writes to its last out parameter.
 */
namespace Win32Security
{
    public enum SID_NAME_USE
    {
    }
}
