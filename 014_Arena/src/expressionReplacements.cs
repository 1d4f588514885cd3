using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one expressionReplacements object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("957935F7-E604-4923-8AB4-AE45E5043F00"), TypeLibType((short)0x1040)]
    public interface expressionReplacements
    {
    }
}
