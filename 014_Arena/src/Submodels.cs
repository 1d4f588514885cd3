using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of SubmodelsClass: the type that callers name; its members are those of ISubmodels.
    /// </summary>
    [ComImport, Guid("4FD5A6D3-77D4-11D1-BD04-0020AF0F614B"), CoClass(typeof(SubmodelsClass))]
    public interface Submodels : ISubmodels
    {
    }
}
