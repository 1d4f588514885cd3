using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of PanClass: the type that callers name; its members are those of IPan.
    /// </summary>
    [ComImport, Guid("C943E821-A37B-11D2-A38F-008048C5738E"), CoClass(typeof(PanClass))]
    public interface Pan : IPan
    {
    }
}
