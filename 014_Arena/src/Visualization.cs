using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of VisualizationClass: the type that callers name; its members are those of IVisualization.
    /// </summary>
    [ComImport, Guid("ABFC8BEC-C5BF-4E01-921D-D89F801D0E50"), CoClass(typeof(VisualizationClass))]
    public interface Visualization : IVisualization
    {
    }
}
