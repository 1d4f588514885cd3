using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one animationProxy object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("1C065EC4-E700-4C34-B35B-B98C2531CEAA"), TypeLibType((short)0x1040)]
    public interface animationProxy
    {
    }
}
