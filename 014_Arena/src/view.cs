using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of viewClass: the type that callers name; its members are those of IView.
    /// </summary>
    [ComImport, Guid("79253501-1E06-11D0-BE86-0020AF0F614B"), CoClass(typeof(viewClass))]
    public interface view : IView
    {
    }
}
