/*
 * COM-imported collection of the submodels in a model, shaped like the stations collection. The
 * difference is that it creates each submodel from a name as well as x and y coordinates.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    [ComImport]
    [Guid("4FD5A6D3-77D4-11D1-BD04-0020AF0F614B")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface ISubmodels : IEnumerable
    {
        [DispId(1610743808)]
        IArenaApp Application { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(1610743809)]
        IModel Parent { [return: MarshalAs(UnmanagedType.Interface)] get; }

        [DispId(1610743810)]
        int Count { get; }

        [DispId(0)]
        ISubmodel this[int index] { [return: MarshalAs(UnmanagedType.Interface)] get; }

        /// <summary>
        /// As in the stations collection, the compiler fills in 1 at each call site that leaves
        /// start out.
        /// </summary>
        [DispId(1610743812)]
        int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);

        [DispId(1610743813)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ISubmodel Create([In, MarshalAs(UnmanagedType.BStr)] string Name, [In] int x, [In] int y);

        /// <summary>
        /// FRestricted hides this DISPID_NEWENUM enumerator from scripting clients, while .NET
        /// foreach still binds to it.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FRestricted)]
        [DispId(-4)]
        new IEnumerator GetEnumerator();
    }
}
