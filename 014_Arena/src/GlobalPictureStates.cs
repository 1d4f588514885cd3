using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of GlobalPictureStatesClass: the type that callers name; its members are those of IGlobalPictureStates.
    /// </summary>
    [ComImport, Guid("0F0CFC0C-02ED-4224-B73A-DCED15614234"), CoClass(typeof(GlobalPictureStatesClass))]
    public interface GlobalPictureStates : IGlobalPictureStates
    {
    }
}
