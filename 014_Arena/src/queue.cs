using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one queue object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("A0200C28-DD34-4954-BDA1-EECF7E7CB432"), TypeLibType((short)0x1040)]
    public interface queue
    {
    }
}
