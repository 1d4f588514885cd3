using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of StatusDatesClass: the type that callers name; its members are those of IStatusDates.
    /// </summary>
    [ComImport, Guid("F44AA176-18AA-11D0-BE81-0020AF0F614B"), CoClass(typeof(StatusDatesClass))]
    public interface StatusDates : IStatusDates
    {
    }
}
