using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Default interface of GlobalPictureClass; the files call none of its members.
    /// </summary>
    [ComImport, Guid("5B223AB7-31A9-49EB-9D9E-7EFF976B5311"), TypeLibType((short)0x1040)]
    public interface IGlobalPicture
    {
    }
}
