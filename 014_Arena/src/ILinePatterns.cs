/*
 * Declares a COM collection that offers only enumeration, so its items can be read with foreach
 * but cannot be searched or added to here.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
namespace Arena
{
    [TypeLibType(4160)]
    [Guid("25685B10-54BE-4593-9F9A-E556C2EA25FF")]
    [ComImport]
    public interface ILinePatterns : IEnumerable
    {
        /// <summary>
        /// The custom marshaler turns the IEnumVARIANT returned under DispId -4 into an
        /// IEnumerator.
        /// </summary>
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", MarshalCookie="")]
        [TypeLibFunc(1)]
        new IEnumerator GetEnumerator();
    }
}
