/*
 * Binds a COM collection of network links. It can be searched by text, enumerated with foreach,
 * and extended by creating a link between two intersection objects.
 */
namespace Arena
{
    using System;
    using System.CodeDom.Compiler;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [TypeLibType(0x1040), ComImport, Guid("DD6B8A15-16FC-11D0-BE7F-0020AF0F614B")]
    public interface INetworkLinks : IEnumerable
    {
        /// <summary>
        /// start defaults to 1 when it is left out.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020004)]
        int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);
        /// <summary>
        /// Both intersections are marshaled as IDispatch, so any object that exposes that interface
        /// can be passed. The optional xVals and yVals VARIANTs become Type.Missing when they are
        /// omitted.
        /// </summary>
        [DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        NetworkLink Create([In, MarshalAs(UnmanagedType.IDispatch)] object srcIntersection, [In, MarshalAs(UnmanagedType.IDispatch)] object destIntersection, [In] bool Rotate, [In] bool Flip, [In, Optional, MarshalAs(UnmanagedType.Struct)] object xVals, [Optional, In, MarshalAs(UnmanagedType.Struct)] object yVals);
        /// <summary>
        /// DispId -4 is the COM new-enum slot, and the marshaler turns the returned IEnumVARIANT
        /// into an IEnumerator.
        /// </summary>
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [DispId(-4), TypeLibFunc(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        new IEnumerator GetEnumerator();
    }
}
