using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one intersection object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("97BBAFAE-7BB2-4512-AE9B-6311959A7A3F"), TypeLibType((short)0x1040)]
    public interface intersection
    {
    }
}
