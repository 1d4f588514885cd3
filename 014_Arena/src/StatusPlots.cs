using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of StatusPlotsClass: the type that callers name; its members are those of IStatusPlots.
    /// </summary>
    [ComImport, Guid("F44AA186-18AA-11D0-BE81-0020AF0F614B"), CoClass(typeof(StatusPlotsClass))]
    public interface StatusPlots : IStatusPlots
    {
    }
}
