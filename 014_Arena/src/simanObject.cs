using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of simanObjectClass: the type that callers name; its members are those of ISimanObject.
    /// </summary>
    [ComImport, Guid("F451514C-1CF9-4E9D-ADFA-85AC1CE540CA"), CoClass(typeof(simanObjectClass))]
    public interface simanObject : ISimanObject
    {
    }
}
