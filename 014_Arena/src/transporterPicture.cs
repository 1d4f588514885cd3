using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of transporterPictureClass: the type that callers name; its members are those of ITransporterPicture.
    /// </summary>
    [ComImport, Guid("90080AA0-17D0-11D0-BE81-0020AF0F614B"), CoClass(typeof(transporterPictureClass))]
    public interface transporterPicture : ITransporterPicture
    {
    }
}
