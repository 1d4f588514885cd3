using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of SelectionClass: the type that callers name; its members are those of ISelection.
    /// </summary>
    [ComImport, Guid("79253502-1E06-11D0-BE86-0020AF0F614B"), CoClass(typeof(SelectionClass))]
    public interface Selection : ISelection
    {
    }
}
