using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of RoutesClass: the type that callers name; its members are those of IRoutes.
    /// </summary>
    [ComImport, Guid("41126800-E69F-11CF-BE58-0020AF0F614B"), CoClass(typeof(RoutesClass))]
    public interface Routes : IRoutes
    {
    }
}
