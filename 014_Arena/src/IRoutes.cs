/*
 * Declares a COM interface over a collection of routes, with calls to search it by text, to create
 * a route between two stations, and to enumerate it.
 */
namespace Arena {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.CustomMarshalers;
    
    
    [Guid("41126800-E69F-11CF-BE58-0020AF0F614B")]
    [TypeLibType(4160)]
    [ComImport()]
    public interface IRoutes : System.Collections.IEnumerable {
        
        /// <summary>
        /// The start argument defaults to 1 when omitted.
        /// </summary>
        [DispId(1610743812)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int Find([In()] smFindType findType, [In()] [MarshalAs(UnmanagedType.BStr)] string text, [In()] int start = 1);
        
        /// <summary>
        /// Stations are passed as IDispatch objects, and the optional coordinate arrays are passed
        /// as VARIANTs.
        /// </summary>
        [DispId(1610743813)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        route Create([In()] [MarshalAs(UnmanagedType.IDispatch)] object srcStation, [In()] [MarshalAs(UnmanagedType.IDispatch)] object destStation, [In()] bool Rotate, [In()] bool Flip, [In()] [Optional()] [MarshalAs(UnmanagedType.Struct)] object xVals, [In()] [Optional()] [MarshalAs(UnmanagedType.Struct)] object yVals);
        
        /// <summary>
        /// DispId -4 is the standard enumerator ID, and the custom marshaler wraps the COM
        /// enumerator as an IEnumerator, so foreach works over this collection.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(1)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef=typeof(EnumeratorToEnumVariantMarshaler))]
        System.Collections.IEnumerator GetEnumerator();
    }
}
