/*
 * Binds a COM queue collection that can be searched by text, enumerated with foreach, and extended
 * through Create.
 */
namespace Arena
{
    using System;
    using System.CodeDom.Compiler;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, TypeLibType(0x1040), Guid("3A5D0941-1713-11D0-BE7F-0020AF0F614B")]
    public interface IQueues : IEnumerable
    {
        /// <summary>
        /// start defaults to 1 when it is left out.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020004)]
        int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);
        /// <summary>
        /// The corner coordinates and queueType are required ints. xVals and yVals are optional
        /// VARIANTs that are passed as Type.Missing when omitted, and the new queue is returned as
        /// an interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020005)]
        [return: MarshalAs(UnmanagedType.Interface)]
        queue Create([In] int x1, [In] int y1, [In] int x2, [In] int y2, [In] int queueType, [Optional, In, MarshalAs(UnmanagedType.Struct)] object xVals, [In, Optional, MarshalAs(UnmanagedType.Struct)] object yVals);
        /// <summary>
        /// DispId -4 is the COM new-enum slot, and the marshaler wraps the returned IEnumVARIANT as
        /// an IEnumerator.
        /// </summary>
        [DispId(-4), TypeLibFunc(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
    }
}
