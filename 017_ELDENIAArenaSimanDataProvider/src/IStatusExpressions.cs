/*
 * COM-imported list of status-expression strings, flagged as hidden. Callers can read an entry by
 * index, count the entries, add one or many at a time, and remove one by index.
 */
using System;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("70773AF8-655E-4A33-A96C-83BBA2F3F6D9")]
    public interface IStatusExpressions
    {
        [DispId(1610743808)]
        IArenaApp Application { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(0)]
        string this[int index] { [return: MarshalAs(UnmanagedType.BStr)] get; }

        [DispId(1610743809)]
        int Count { get; }

        [DispId(1610743810)]
        int Add([In, MarshalAs(UnmanagedType.BStr)] string statusExpression);

        [DispId(1610743811)]
        void Remove([In] int index);

        /// <summary>
        /// The array goes to COM as a SAFEARRAY of BSTR, so each element travels as a string.
        /// </summary>
        [DispId(1610743812)]
        void AddRange([In, MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)] string[] expressions);
    }
}
