using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of resourcePictureClass: the type that callers name; its members are those of IResourcePicture.
    /// </summary>
    [ComImport, Guid("FB0EA6EC-F0D2-41AC-AEEE-3F510AE35D8D"), CoClass(typeof(resourcePictureClass))]
    public interface resourcePicture : IResourcePicture
    {
    }
}
