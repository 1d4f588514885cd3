using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of StatusHistogramsClass: the type that callers name; its members are those of IStatusHistograms.
    /// </summary>
    [ComImport, Guid("F44AA182-18AA-11D0-BE81-0020AF0F614B"), CoClass(typeof(StatusHistogramsClass))]
    public interface StatusHistograms : IStatusHistograms
    {
    }
}
