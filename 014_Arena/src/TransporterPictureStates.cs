using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of TransporterPictureStatesClass: the type that callers name; its members are those of ITransporterPictureStates.
    /// </summary>
    [ComImport, Guid("0F0CFC0C-02ED-4222-B73A-DCED15614234"), CoClass(typeof(TransporterPictureStatesClass))]
    public interface TransporterPictureStates : ITransporterPictureStates
    {
    }
}
