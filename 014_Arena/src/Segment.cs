using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one Segment object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("37E267B7-8661-48BB-ADFF-9B21979F1BC3"), TypeLibType((short)0x1040)]
    public interface Segment
    {
    }
}
