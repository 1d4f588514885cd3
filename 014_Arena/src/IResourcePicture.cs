using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Default interface of resourcePictureClass; the files call none of its members.
    /// </summary>
    [ComImport, Guid("FB0EA6EC-F0D2-41AC-AEEE-3F510AE35D8D"), TypeLibType((short)0x1040)]
    public interface IResourcePicture
    {
    }
}
