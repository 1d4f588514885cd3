/*
 * Declares the COM collection of distances between stations. Find searches it by an smFindType and
 * a text from start, which defaults to 1. Create adds a distance, and foreach walks the items
 * through the marshaled enumerator.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
namespace Arena
{
    [TypeLibType(4160)]
    [Guid("DD6B8A11-16FC-11D0-BE7F-0020AF0F614B")]
    [ComImport]
    public interface IDistances : IEnumerable
    {
        [DispId(0x60020004)]
        int Find([In] smFindType findType, [MarshalAs(UnmanagedType.BStr), In] string text, [In] int start = 1);
        /// <summary>
        /// Both stations are passed as IDispatch pointers. Rotate and Flip are plain booleans, and
        /// xVals and yVals are VARIANTs that the caller may omit.
        /// </summary>
        [DispId(0x60020005)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Distance Create([In, MarshalAs(UnmanagedType.IDispatch)] object srcStation, [In, MarshalAs(UnmanagedType.IDispatch)] object destStation, [In] bool Rotate, [In] bool Flip, [MarshalAs(UnmanagedType.Struct), In, Optional] object xVals, [MarshalAs(UnmanagedType.Struct), In, Optional] object yVals);
        /// <summary>
        /// DispId -4 is the standard COM enumeration id. The custom marshaler wraps the returned
        /// IEnumVARIANT as a .NET IEnumerator.
        /// </summary>
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", MarshalCookie="")]
        [TypeLibFunc(1)]
        new IEnumerator GetEnumerator();
    }
}
