using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Outgoing event interface with no events that the files handle; its sink helper holds only the cookie.
    /// </summary>
    [ComImport, Guid("EF4CF98C-DAF7-4316-AF46-2D4FD7CBF3B2"), TypeLibType((short)0x1010), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface ETemplatePI
    {
    }
}
