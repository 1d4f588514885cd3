/*
 * Presents a model's parking areas as an enumerable COM collection, with Parent returning the
 * owning IModel. Items are reached by index, by Find or through foreach, which relies on the
 * custom-marshaled enumerator. Two factory methods create a new parking area for either a station
 * or an intersection object, each taking a parking type and sets of x and y values, and return the
 * new IParkingArea for further setup through its own properties.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.CustomMarshalers;

namespace ELDENIA.Arena.SimanDataProvider
{
    [ComImport, Guid("90080AAC-17D0-11D0-BE81-0020AF0F614B"), TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FDual)]
    public interface IParkingAreas : IEnumerable
    {
        [DispId(0x60020000)]
        IArenaApp Application
        {
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispId(0x60020000), MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        [DispId(0x60020001)]
        IModel Parent
        {
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispId(0x60020001), MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        [DispId(0x60020002)]
        int Count
        {
            [DispId(0x60020002), MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        [DispId(0)]
        IParkingArea this[int index]
        {
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0)]
            get;
        }

        /// <summary>
        /// Leaving start out passes 1 as the first position searched.
        /// </summary>
        [DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall)]
        int Find([In] smFindType findType, [MarshalAs(UnmanagedType.BStr), In] string text, [In, Optional, DefaultParameterValue(1)] int start);
        /// <summary>
        /// The station goes over as an IDispatch pointer and xVals and yVals as VARIANTs, so they
        /// may carry arrays; what shapes the server accepts is decided on its side.
        /// </summary>
        [DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        IParkingArea CreateStationParkingArea([In, MarshalAs(UnmanagedType.IDispatch)] object station, [In] int parkingType, [In, MarshalAs(UnmanagedType.Struct)] object xVals, [MarshalAs(UnmanagedType.Struct), In] object yVals);
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60020006), MethodImpl(MethodImplOptions.InternalCall)]
        IParkingArea CreateIntersectionParkingArea([MarshalAs(UnmanagedType.IDispatch), In] object intersection, [In] int parkingType, [In, MarshalAs(UnmanagedType.Struct)] object xVals, [In, MarshalAs(UnmanagedType.Struct)] object yVals);
        [TypeLibFunc((short) 1), DispId(-4), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef = typeof(EnumeratorToEnumVariantMarshaler))]
        IEnumerator GetEnumerator();
    }
}
