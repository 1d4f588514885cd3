using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one expressionLookups object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("43653FF7-2082-4958-A73F-584884941E08"), TypeLibType((short)0x1040)]
    public interface expressionLookups
    {
    }
}
