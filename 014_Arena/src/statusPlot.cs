using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of statusPlotClass: the type that callers name; its members are those of IStatusPlot.
    /// </summary>
    [ComImport, Guid("F44AA188-18AA-11D0-BE81-0020AF0F614B"), CoClass(typeof(statusPlotClass))]
    public interface statusPlot : IStatusPlot
    {
    }
}
