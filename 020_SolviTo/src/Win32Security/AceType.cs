/*
 * ACE kinds, one byte wide; allowed and denied are listed.
 */
namespace Win32Security
{
    public enum AceType : byte
    {
        ACCESS_ALLOWED_ACE_TYPE = 0,
        ACCESS_DENIED_ACE_TYPE = 1
    }
}
