using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of OperandsClass: the type that callers name; its members are those of IOperands.
    /// </summary>
    [ComImport, Guid("D2235D8C-E4C7-11CF-96E7-0020AF6D0CAD"), CoClass(typeof(OperandsClass))]
    public interface Operands : IOperands
    {
    }
}
