/*
 * Declares the COM collection of intersections. Find searches by an smFindType and a text from
 * start, which defaults to 1, and Create adds an intersection at x, y.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
namespace Arena
{
    [TypeLibType(4160)]
    [Guid("930891D1-16E4-11D0-BE7F-0020AF0F614B")]
    [ComImport]
    public interface IIntersections : IEnumerable
    {
        [DispId(0x60020004)]
        int Find([In] smFindType findType, [MarshalAs(UnmanagedType.BStr), In] string text, [In] int start = 1);
        [DispId(0x60020005)]
        [return: MarshalAs(UnmanagedType.Interface)]
        intersection Create([In] int x, [In] int y);
        /// <summary>
        /// The method is restricted, so scripting clients do not list it. The marshaler turns the
        /// COM enumerator into an IEnumerator for foreach.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(1)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", MarshalCookie="")]
        new IEnumerator GetEnumerator();
    }
}
