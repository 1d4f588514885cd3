using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of GlobalPicturesClass: the type that callers name; its members are those of IGlobalPictures.
    /// </summary>
    [ComImport, Guid("90080AA7-17D0-11D0-BE81-0020AF0F614B"), CoClass(typeof(GlobalPicturesClass))]
    public interface GlobalPictures : IGlobalPictures
    {
    }
}
