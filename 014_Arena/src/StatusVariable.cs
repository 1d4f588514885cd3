using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one StatusVariable object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("EC7B03EB-18AB-4ABC-8126-0F52511A7218"), TypeLibType((short)0x1040)]
    public interface StatusVariable
    {
    }
}
