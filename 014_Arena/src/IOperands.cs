/*
 * Gives managed access to a COM operand collection, which can be searched by text with Find or
 * walked with foreach through the marshaled enumerator.
 */
namespace Arena
{
    using System;
    using System.CodeDom.Compiler;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [TypeLibType(0x1040), Guid("D2235D8C-E4C7-11CF-96E7-0020AF6D0CAD"), ComImport]
    public interface IOperands : IEnumerable
    {
        /// <summary>
        /// start defaults to 1 when it is omitted, and text is passed as a BSTR.
        /// </summary>
        [DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);
        /// <summary>
        /// TypeLibFunc 1 marks this method restricted. DispId -4 is the COM new-enum slot, whose
        /// IEnumVARIANT the marshaler wraps as an IEnumerator.
        /// </summary>
        [TypeLibFunc(1), DispId(-4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
    }
}
