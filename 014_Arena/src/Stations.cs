using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of StationsClass: the type that callers name; its members are those of IStations.
    /// </summary>
    [ComImport, Guid("F009A300-E6A1-11CF-BE58-0020AF0F614B"), CoClass(typeof(StationsClass))]
    public interface Stations : IStations
    {
    }
}
