using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one Distance object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("DD6B8A13-16FC-11D0-BE7F-0020AF0F614B"), TypeLibType((short)0x1040)]
    public interface Distance
    {
    }
}
