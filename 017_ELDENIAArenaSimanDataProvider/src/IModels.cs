/*
 * Exposes the COM server's collection of IModel objects to .NET through a dual interface, so calls
 * can go early-bound through the vtable or late-bound through IDispatch by DispId. Callers reach
 * items by index, by Find, or with foreach, which works because GetEnumerator is marshaled from
 * the server's enumerator. Add, Open and OpenEx each return an IModel wrapper, while Close acts on
 * the collection itself.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.CustomMarshalers;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Member order must match the server's vtable, because a ComImport interface binds early-bound
    /// calls by declaration position; inserting or reordering members shifts every later slot.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FDual), Guid("D2235D82-E4C7-11CF-96E7-0020AF6D0CAD")]
    public interface IModels : IEnumerable
    {
        [DispId(0x60020000)]
        IArenaApp Application
        {
            [DispId(0x60020000), MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(0x60020001)]
        IArenaApp Parent
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020001)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(0x60020002)]
        int Count
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020002)]
            get;
        }

        /// <summary>
        /// DispId 0 makes this the default member, so late-bound callers can index the collection
        /// object directly.
        /// </summary>
        [DispId(0)]
        IModel this[int index]
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Omitting start passes 1 as the first position searched.
        /// </summary>
        [DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall)]
        int Find([In] smFindType findType, [MarshalAs(UnmanagedType.BStr), In] string text, [In, Optional, DefaultParameterValue(1)] int start);
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall)]
        IModel Add();
        [DispId(0x60020006), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        IModel Open([In, MarshalAs(UnmanagedType.BStr)] string Name);
        [DispId(0x60020007), MethodImpl(MethodImplOptions.InternalCall)]
        void Close();
        /// <summary>
        /// DispId -4 is the standard new-enumerator id, and the custom marshaler wraps the returned
        /// COM enumerator as an IEnumerator; flag 1 marks it restricted in the type library.
        /// </summary>
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef = typeof(EnumeratorToEnumVariantMarshaler))]
        [DispId(-4), TypeLibFunc((short) 1), MethodImpl(MethodImplOptions.InternalCall)]
        IEnumerator GetEnumerator();
        /// <summary>
        /// Flag 0x40 hides this method in the type library, though it stays callable from .NET.
        /// </summary>
        [DispId(0x60020008), MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc((short) 0x40)]
        [return: MarshalAs(UnmanagedType.Interface)]
        IModel OpenEx([MarshalAs(UnmanagedType.BStr), In] string Name, [In] smModelsOpenExType openType);
    }
}
