using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of panelClass: the type that callers name; its members are those of IPanel.
    /// </summary>
    [ComImport, Guid("8D07D923-CC9C-11CF-ABE1-F1615BB39860"), CoClass(typeof(panelClass))]
    public interface panel : IPanel
    {
    }
}
