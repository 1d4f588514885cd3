using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of EmbeddedsClass: the type that callers name; its members are those of IEmbeddeds.
    /// </summary>
    [ComImport, Guid("312DF421-43BF-11D0-BEA4-0020AF0F614B"), CoClass(typeof(EmbeddedsClass))]
    public interface Embeddeds : IEmbeddeds
    {
    }
}
