using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of TransporterPicturesClass: the type that callers name; its members are those of ITransporterPictures.
    /// </summary>
    [ComImport, Guid("90080A9E-17D0-11D0-BE81-0020AF0F614B"), CoClass(typeof(TransporterPicturesClass))]
    public interface TransporterPictures : ITransporterPictures
    {
    }
}
