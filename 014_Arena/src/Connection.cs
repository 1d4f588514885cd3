using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of ConnectionClass: the type that callers name; its members are those of IConnection.
    /// </summary>
    [ComImport, Guid("F8959803-1D22-11D0-BE84-0020AF0F614B"), CoClass(typeof(ConnectionClass))]
    public interface Connection : IConnection
    {
    }
}
