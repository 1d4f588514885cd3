using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of StatusVariablesClass: the type that callers name; its members are those of IStatusVariables.
    /// </summary>
    [ComImport, Guid("F44AA175-18AA-11D0-BE81-0020AF0F614B"), CoClass(typeof(StatusVariablesClass))]
    public interface StatusVariables : IStatusVariables
    {
    }
}
