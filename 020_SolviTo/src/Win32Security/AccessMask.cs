/*
 * Access rights held as a raw unsigned 32-bit mask.
 */
namespace Win32Security
{
    public enum AccessMask : uint
    {
    }
}
