using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of LinePatternListClass: the type that callers name; its members are those of ILinePatternList.
    /// </summary>
    [ComImport, Guid("69720AC5-5206-444D-81CE-477DA2D22949"), CoClass(typeof(LinePatternListClass))]
    public interface LinePatternList : ILinePatternList
    {
    }
}
