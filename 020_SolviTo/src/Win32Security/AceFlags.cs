/*
 * Per-ACE flags stored as one byte in each ACE header.
 */
namespace Win32Security
{
    public enum AceFlags : byte
    {
    }
}
