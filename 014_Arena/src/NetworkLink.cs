using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one NetworkLink object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("87DD0975-1D31-406D-A4AA-6DB5B2F2145B"), TypeLibType((short)0x1040)]
    public interface NetworkLink
    {
    }
}
