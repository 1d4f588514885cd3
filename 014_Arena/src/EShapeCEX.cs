using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Outgoing event interface with no events that the files handle; its sink helper holds only the cookie.
    /// </summary>
    [ComImport, Guid("AF20CBEB-BC76-44F8-ADC6-3AA9F6E096DC"), TypeLibType((short)0x1010), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface EShapeCEX
    {
    }
}
