/*
 * Declares the COM collection of entity pictures. Find searches by an smFindType and a text from
 * start, which defaults to 1, and Create adds a picture at x, y.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
namespace Arena
{
    [TypeLibType(4160)]
    [Guid("90080A95-17D0-11D0-BE81-0020AF0F614B")]
    [ComImport]
    public interface IEntityPictures : IEnumerable
    {
        [DispId(0x60020004)]
        int Find([In] smFindType findType, [MarshalAs(UnmanagedType.BStr), In] string text, [In] int start = 1);
        [DispId(0x60020005)]
        [return: MarshalAs(UnmanagedType.Interface)]
        entityPicture Create([In] int x, [In] int y);
        /// <summary>
        /// The method is restricted, so scripting clients do not list it. The marshaler turns the
        /// COM enumerator into an IEnumerator for foreach.
        /// </summary>
        [TypeLibFunc(1)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", MarshalCookie="")]
        [DispId(-4)]
        new IEnumerator GetEnumerator();
    }
}
