using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Coclass interface of OPCDataItemClass: the type that callers name; its members are those of IOPCDataItem.
    /// </summary>
    [ComImport, Guid("1BADD512-F02E-442E-AF0B-0EE27BF9AAD8"), CoClass(typeof(OPCDataItemClass))]
    public interface OPCDataItem : IOPCDataItem
    {
    }
}
