using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one StorageArea object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("83BCD106-E0B6-4B36-859A-0C45C221F0A0"), TypeLibType((short)0x1040)]
    public interface StorageArea
    {
    }
}
