using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of IntersectionsClass: the type that callers name; its members are those of IIntersections.
    /// </summary>
    [ComImport, Guid("930891D1-16E4-11D0-BE7F-0020AF0F614B"), CoClass(typeof(IntersectionsClass))]
    public interface Intersections : IIntersections
    {
    }
}
