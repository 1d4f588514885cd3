using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of EmbeddedClass: the type that callers name; its members are those of IEmbedded.
    /// </summary>
    [ComImport, Guid("312DF424-43BF-11D0-BEA4-0020AF0F614B"), CoClass(typeof(EmbeddedClass))]
    public interface Embedded : IEmbedded
    {
    }
}
