using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of operandClass: the type that callers name; its members are those of IOperand.
    /// </summary>
    [ComImport, Guid("D2235D80-E4C7-11CF-96E7-0020AF6D0CAD"), CoClass(typeof(operandClass))]
    public interface operand : IOperand
    {
    }
}
