/*
 * Chooses the SID that CreateWellKnownSid builds; WinAnonymousSid is the one member.
 */
namespace Win32Security
{
    public enum WELL_KNOWN_SID_TYPE
    {
        WinAnonymousSid = 13
    }
}
