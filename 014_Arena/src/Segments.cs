using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of SegmentsClass: the type that callers name; its members are those of ISegments.
    /// </summary>
    [ComImport, Guid("62CA0BC1-16EB-11D0-BE7F-0020AF0F614B"), CoClass(typeof(SegmentsClass))]
    public interface Segments : ISegments
    {
    }
}
