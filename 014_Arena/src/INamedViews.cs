/*
 * Lets managed code search, enumerate and create named views on a COM collection. A foreach over
 * it binds to GetEnumerator, which the runtime forwards to the COM enumerator.
 */
namespace Arena
{
    using System;
    using System.CodeDom.Compiler;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, TypeLibType(0x1040), Guid("038FE2F1-21E7-11D0-BE8D-0020AF0F614B")]
    public interface INamedViews : IEnumerable
    {
        /// <summary>
        /// start defaults to 1 when the caller leaves it out, and text is passed as a BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020004)]
        int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);
        /// <summary>
        /// DispId -4 is the standard COM new-enum slot. The custom marshaler wraps the returned
        /// IEnumVARIANT as an IEnumerator, and new hides the inherited IEnumerable member so
        /// foreach binds here.
        /// </summary>
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc(1), DispId(-4)]
        new IEnumerator GetEnumerator();
        /// <summary>
        /// The four corner arguments are passed as VARIANTs. Any that are left out are passed as
        /// Type.Missing, so the COM side treats them as not supplied.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020005)]
        [return: MarshalAs(UnmanagedType.Interface)]
        namedView Create([In, MarshalAs(UnmanagedType.BStr)] string Name, [In, MarshalAs(UnmanagedType.BStr)] string hotkey, [Optional, In, MarshalAs(UnmanagedType.Struct)] object upperLeftX, [Optional, In, MarshalAs(UnmanagedType.Struct)] object upperLeftY, [Optional, In, MarshalAs(UnmanagedType.Struct)] object lowerRightX, [In, MarshalAs(UnmanagedType.Struct), Optional] object lowerRightY);
    }
}
