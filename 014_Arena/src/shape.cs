using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of shapeClass: the type that callers name; its members are those of IShape.
    /// </summary>
    [ComImport, Guid("A79F55B2-1314-11D0-BE7C-0020AF0F614B"), CoClass(typeof(shapeClass))]
    public interface shape : IShape
    {
    }
}
