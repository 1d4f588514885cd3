using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one moduleDefinition object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("48BD1CC4-55C6-4369-A1FC-CACFF9E6638F"), TypeLibType((short)0x1040)]
    public interface moduleDefinition
    {
    }
}
