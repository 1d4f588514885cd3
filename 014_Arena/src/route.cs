using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one route object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("1A92DA5A-E183-460E-B230-D0A8DB8430F3"), TypeLibType((short)0x1040)]
    public interface route
    {
    }
}
