using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of NetworkLinksClass: the type that callers name; its members are those of INetworkLinks.
    /// </summary>
    [ComImport, Guid("DD6B8A15-16FC-11D0-BE7F-0020AF0F614B"), CoClass(typeof(NetworkLinksClass))]
    public interface NetworkLinks : INetworkLinks
    {
    }
}
