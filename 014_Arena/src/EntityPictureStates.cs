using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of EntityPictureStatesClass: the type that callers name; its members are those of IEntityPictureStates.
    /// </summary>
    [ComImport, Guid("0F0CFC0C-02ED-4226-B73A-DCED15614234"), CoClass(typeof(EntityPictureStatesClass))]
    public interface EntityPictureStates : IEntityPictureStates
    {
    }
}
