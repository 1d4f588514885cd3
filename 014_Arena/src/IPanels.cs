/*
 * Binds a COM panel collection. Find searches it, Attach takes a panel name and returns a panel
 * object, and foreach walks it through the marshaled enumerator.
 */
namespace Arena
{
    using System;
    using System.CodeDom.Compiler;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [TypeLibType(0x1040), ComImport, Guid("D2235D84-E4C7-11CF-96E7-0020AF6D0CAD")]
    public interface IPanels : IEnumerable
    {
        /// <summary>
        /// start defaults to 1 when it is omitted.
        /// </summary>
        [DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);
        /// <summary>
        /// panelName is passed as a BSTR, and the result is marshaled back as an interface pointer.
        /// </summary>
        [DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        panel Attach([In, MarshalAs(UnmanagedType.BStr)] string panelName);
        /// <summary>
        /// DispId -4 is the COM new-enum slot, and the marshaler wraps its IEnumVARIANT as an
        /// IEnumerator for foreach.
        /// </summary>
        [TypeLibFunc(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
    }
}
