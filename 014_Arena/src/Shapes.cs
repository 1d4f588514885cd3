using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of ShapesClass: the type that callers name; its members are those of IShapes.
    /// </summary>
    [ComImport, Guid("A79F55B0-1314-11D0-BE7C-0020AF0F614B"), CoClass(typeof(ShapesClass))]
    public interface Shapes : IShapes
    {
    }
}
