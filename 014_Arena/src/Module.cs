using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of ModuleClass: the type that callers name; its members are those of IModule.
    /// </summary>
    [ComImport, Guid("37FD9D50-DF3E-11CF-96E5-0020AF6D0CAD"), CoClass(typeof(ModuleClass))]
    public interface Module : IModule
    {
    }
}
