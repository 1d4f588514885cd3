using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of ModuleDefinitionsClass: the type that callers name; its members are those of IModuleDefinitions.
    /// </summary>
    [ComImport, Guid("D2235D86-E4C7-11CF-96E7-0020AF6D0CAD"), CoClass(typeof(ModuleDefinitionsClass))]
    public interface ModuleDefinitions : IModuleDefinitions
    {
    }
}
