using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of StatusLevelsClass: the type that callers name; its members are those of IStatusLevels.
    /// </summary>
    [ComImport, Guid("F44AA17E-18AA-11D0-BE81-0020AF0F614B"), CoClass(typeof(StatusLevelsClass))]
    public interface StatusLevels : IStatusLevels
    {
    }
}
