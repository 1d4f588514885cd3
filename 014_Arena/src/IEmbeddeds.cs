/*
 * Declares the COM collection of embedded items. Find searches it by an smFindType and a text from
 * start, which defaults to 1, Create adds an item, and foreach walks the items.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
namespace Arena
{
    [TypeLibType(4160)]
    [Guid("312DF421-43BF-11D0-BEA4-0020AF0F614B")]
    [ComImport]
    public interface IEmbeddeds : IEnumerable
    {
        [DispId(0x60020004)]
        int Find([In] smFindType findType, [MarshalAs(UnmanagedType.BStr), In] string text, [In] int start = 1);
        /// <summary>
        /// The file name is passed as a BSTR. The new item is placed with its upper-left corner at
        /// upperLeftX, upperLeftY, and its kind comes from smActiveXType.
        /// </summary>
        [DispId(0x60020005)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Embedded Create([MarshalAs(UnmanagedType.BStr), In] string embeddedFile, [In] smActiveXType Type, [In] int upperLeftX, [In] int upperLeftY);
        /// <summary>
        /// Flag 1 marks this method restricted, so scripting clients do not list it, while foreach
        /// still reaches it through DispId -4.
        /// </summary>
        [TypeLibFunc(1)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", MarshalCookie="")]
        [DispId(-4)]
        new IEnumerator GetEnumerator();
    }
}
