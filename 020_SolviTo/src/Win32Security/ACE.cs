using System.Runtime.InteropServices;

namespace Win32Security
{
    /// <summary>
    /// The part every ACE starts with; its header gives the type and the real size.
    /// </summary>
    [StructLayout( LayoutKind.Sequential )]
    public struct ACE
    {
        public ACE_HEADER Header;
    }
}
