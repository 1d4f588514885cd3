using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of ResourcePictureStatesClass: the type that callers name; its members are those of IResourcePictureStates.
    /// </summary>
    [ComImport, Guid("0F0CFC0C-02ED-4220-B73A-DCED15614234"), CoClass(typeof(ResourcePictureStatesClass))]
    public interface ResourcePictureStates : IResourcePictureStates
    {
    }
}
