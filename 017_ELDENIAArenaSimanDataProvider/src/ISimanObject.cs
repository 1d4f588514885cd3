/*
 * COM-imported dual interface over a single object, which returns its identifier and its property
 * values as strings, read either by property name or by property number.
 */
using System;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Keep the members in their declared order, because a ComImport dual interface binds its
    /// members through the vtable in that order.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("F451514C-1CF9-4E9D-ADFA-85AC1CE540CA")]
    public interface ISimanObject
    {
        [DispId(1610743808)]
        string Id { [return: MarshalAs(UnmanagedType.BStr)] get; }

        [DispId(1610743809)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetPropertyValueByName([MarshalAs(UnmanagedType.BStr), In] string Name);

        [DispId(1610743810)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetPropertyValue([In] int propNum);
    }
}
