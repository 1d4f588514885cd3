using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one station object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("E3199202-AD26-464F-B811-601A4456E36E"), TypeLibType((short)0x1040)]
    public interface station
    {
    }
}
