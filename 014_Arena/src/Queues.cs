using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of QueuesClass: the type that callers name; its members are those of IQueues.
    /// </summary>
    [ComImport, Guid("3A5D0941-1713-11D0-BE7F-0020AF0F614B"), CoClass(typeof(QueuesClass))]
    public interface Queues : IQueues
    {
    }
}
