using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of ResourcePicturesClass: the type that callers name; its members are those of IResourcePictures.
    /// </summary>
    [ComImport, Guid("90080AA2-17D0-11D0-BE81-0020AF0F614B"), CoClass(typeof(ResourcePicturesClass))]
    public interface ResourcePictures : IResourcePictures
    {
    }
}
