using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of EntityPicturesClass: the type that callers name; its members are those of IEntityPictures.
    /// </summary>
    [ComImport, Guid("90080A95-17D0-11D0-BE81-0020AF0F614B"), CoClass(typeof(EntityPicturesClass))]
    public interface EntityPictures : IEntityPictures
    {
    }
}
