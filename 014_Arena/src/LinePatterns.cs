using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of LinePatternsClass: the type that callers name; its members are those of ILinePatterns.
    /// </summary>
    [ComImport, Guid("25685B10-54BE-4593-9F9A-E556C2EA25FF"), CoClass(typeof(LinePatternsClass))]
    public interface LinePatterns : ILinePatterns
    {
    }
}
