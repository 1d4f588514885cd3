using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one statusClock object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("AF65AB1B-79AE-4A2E-B547-FB1C14808420"), TypeLibType((short)0x1040)]
    public interface statusClock
    {
    }
}
