using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of namedViewClass: the type that callers name; its members are those of INamedView.
    /// </summary>
    [ComImport, Guid("038FE2F3-21E7-11D0-BE8D-0020AF0F614B"), CoClass(typeof(namedViewClass))]
    public interface namedView : INamedView
    {
    }
}
