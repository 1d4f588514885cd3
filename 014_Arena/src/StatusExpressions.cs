using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of StatusExpressionsClass: the type that callers name; its members are those of IStatusExpressions.
    /// </summary>
    [ComImport, Guid("70773AF8-655E-4A33-A96C-83BBA2F3F6D9"), CoClass(typeof(StatusExpressionsClass))]
    public interface StatusExpressions : IStatusExpressions
    {
    }
}
