using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of StorageAreasClass: the type that callers name; its members are those of IStorageAreas.
    /// </summary>
    [ComImport, Guid("3A5D0949-1713-11D0-BE7F-0020AF0F614B"), CoClass(typeof(StorageAreasClass))]
    public interface StorageAreas : IStorageAreas
    {
    }
}
