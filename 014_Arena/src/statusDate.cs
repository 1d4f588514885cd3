using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one statusDate object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("0E24ECE5-1BDA-47EF-BF7F-8C7FD3361FFB"), TypeLibType((short)0x1040)]
    public interface statusDate
    {
    }
}
