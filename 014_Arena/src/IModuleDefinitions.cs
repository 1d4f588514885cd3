/*
 * Declares the COM collection of module definitions. No Create is declared here, so callers can
 * only search it with Find, starting from start, which defaults to 1, and walk it with foreach.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
namespace Arena
{
    [TypeLibType(4160)]
    [Guid("D2235D86-E4C7-11CF-96E7-0020AF6D0CAD")]
    [ComImport]
    public interface IModuleDefinitions : IEnumerable
    {
        [DispId(0x60020004)]
        int Find([In] smFindType findType, [MarshalAs(UnmanagedType.BStr), In] string text, [In] int start = 1);
        /// <summary>
        /// The method is restricted, so scripting clients do not list it. The marshaler turns the
        /// COM enumerator into an IEnumerator.
        /// </summary>
        [TypeLibFunc(1)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", MarshalCookie="")]
        [DispId(-4)]
        new IEnumerator GetEnumerator();
    }
}
