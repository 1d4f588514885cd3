using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Default interface of LinePatternListClass; the files call none of its members.
    /// </summary>
    [ComImport, Guid("69720AC5-5206-444D-81CE-477DA2D22949"), TypeLibType((short)0x1040)]
    public interface ILinePatternList
    {
    }
}
