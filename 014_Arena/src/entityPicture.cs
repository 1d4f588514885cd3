using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of entityPictureClass: the type that callers name; its members are those of IEntityPicture.
    /// </summary>
    [ComImport, Guid("C06B54CB-2EE0-4040-8497-431483A5ABA8"), CoClass(typeof(entityPictureClass))]
    public interface entityPicture : IEntityPicture
    {
    }
}
