using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one statusLevel object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("6AF524A7-A65E-4D7E-BF3C-2EA3E4B453F5"), TypeLibType((short)0x1040)]
    public interface statusLevel
    {
    }
}
