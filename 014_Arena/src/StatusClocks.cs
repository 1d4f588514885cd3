using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of StatusClocksClass: the type that callers name; its members are those of IStatusClocks.
    /// </summary>
    [ComImport, Guid("F44AA17A-18AA-11D0-BE81-0020AF0F614B"), CoClass(typeof(StatusClocksClass))]
    public interface StatusClocks : IStatusClocks
    {
    }
}
