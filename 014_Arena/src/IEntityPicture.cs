using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Default interface of entityPictureClass; the files call none of its members.
    /// </summary>
    [ComImport, Guid("C06B54CB-2EE0-4040-8497-431483A5ABA8"), TypeLibType((short)0x1040)]
    public interface IEntityPicture
    {
    }
}
