using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of ConnectionsClass: the type that callers name; its members are those of IConnections.
    /// </summary>
    [ComImport, Guid("F8959801-1D22-11D0-BE84-0020AF0F614B"), CoClass(typeof(ConnectionsClass))]
    public interface Connections : IConnections
    {
    }
}
