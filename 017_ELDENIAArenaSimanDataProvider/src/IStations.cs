/*
 * COM-imported collection of the stations that belong to a model. It supports counting, access by
 * index, text search, creating a station at x and y coordinates, and enumeration.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("F009A300-E6A1-11CF-BE58-0020AF0F614B")]
    public interface IStations : IEnumerable
    {
        [DispId(1610743808)]
        IArenaApp Application { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(1610743809)]
        IModel Parent { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(1610743810)]
        int Count { get; }

        [DispId(0)]
        IStation this[int index] { [return: MarshalAs(UnmanagedType.Interface)] get; }

        /// <summary>
        /// The compiler writes the default start of 1 into each call site, so every call that
        /// leaves it out passes 1.
        /// </summary>
        [DispId(1610743812)]
        int Find([In]smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);

        [DispId(1610743813)]
        [return: MarshalAs(UnmanagedType.Interface)]
        IStation Create([In]int x, [In]int y);

        /// <summary>
        /// DispId -4 marks the standard COM enumerator, and new hides IEnumerable.GetEnumerator so
        /// that foreach binds to this one.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(TypeLibFuncFlags.FRestricted)]
        new IEnumerator GetEnumerator();
    }
}
