using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of PanelsClass: the type that callers name; its members are those of IPanels.
    /// </summary>
    [ComImport, Guid("D2235D84-E4C7-11CF-96E7-0020AF6D0CAD"), CoClass(typeof(PanelsClass))]
    public interface Panels : IPanels
    {
    }
}
