using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of GlobalPictureClass: the type that callers name; its members are those of IGlobalPicture.
    /// </summary>
    [ComImport, Guid("5B223AB7-31A9-49EB-9D9E-7EFF976B5311"), CoClass(typeof(GlobalPictureClass))]
    public interface GlobalPicture : IGlobalPicture
    {
    }
}
