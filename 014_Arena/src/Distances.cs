using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of DistancesClass: the type that callers name; its members are those of IDistances.
    /// </summary>
    [ComImport, Guid("DD6B8A11-16FC-11D0-BE7F-0020AF0F614B"), CoClass(typeof(DistancesClass))]
    public interface Distances : IDistances
    {
    }
}
