using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of SeizeAreasClass: the type that callers name; its members are those of ISeizeAreas.
    /// </summary>
    [ComImport, Guid("90080A91-17D0-11D0-BE81-0020AF0F614B"), CoClass(typeof(SeizeAreasClass))]
    public interface SeizeAreas : ISeizeAreas
    {
    }
}
