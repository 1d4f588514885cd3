using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one Submodel object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("4FD5A6D5-77D4-11D1-BD04-0020AF0F614B"), TypeLibType((short)0x1040)]
    public interface Submodel
    {
    }
}
