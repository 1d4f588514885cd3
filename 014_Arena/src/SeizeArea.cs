using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one SeizeArea object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("54D1A45E-7358-4266-96CC-52D9A919D360"), TypeLibType((short)0x1040)]
    public interface SeizeArea
    {
    }
}
