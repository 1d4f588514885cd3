using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of ModelsClass: the type that callers name; the methods of IModels and the count.
    /// </summary>
    [ComImport, Guid("D2235D82-E4C7-11CF-96E7-0020AF6D0CAD"), CoClass(typeof(ModelsClass))]
    public interface Models : IModels
    {
        /// <summary>Number of open models.</summary>
        int Count { get; }
    }
}
