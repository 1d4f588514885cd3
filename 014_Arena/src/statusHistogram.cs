using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Dual interface of one statusHistogram object of a model; the files name it only as a return or parameter type.
    /// </summary>
    [ComImport, Guid("2CFA6EA9-FBF9-449E-8509-ED9975E1FCD9"), TypeLibType((short)0x1040)]
    public interface statusHistogram
    {
    }
}
