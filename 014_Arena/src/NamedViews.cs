using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of NamedViewsClass: the type that callers name; its members are those of INamedViews.
    /// </summary>
    [ComImport, Guid("038FE2F1-21E7-11D0-BE8D-0020AF0F614B"), CoClass(typeof(NamedViewsClass))]
    public interface NamedViews : INamedViews
    {
    }
}
