using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of SimanObjectsClass: the type that callers name; its members are those of ISimanObjects.
    /// </summary>
    [ComImport, Guid("9CADB0BA-E316-4136-A174-F48B3AA7BF1A"), CoClass(typeof(SimanObjectsClass))]
    public interface SimanObjects : ISimanObjects
    {
    }
}
