/*
 * Declares a COM collection that offers only enumeration, so callers can read its items with
 * foreach but cannot search or add to it here.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
namespace Arena
{
    [TypeLibType(4160)]
    [Guid("0F0CFC0C-02ED-4226-B73A-DCED15614234")]
    [ComImport]
    public interface IEntityPictureStates : IEnumerable
    {
        /// <summary>
        /// The custom marshaler turns the IEnumVARIANT returned under DispId -4 into an
        /// IEnumerator.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(1)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", MarshalCookie="")]
        new IEnumerator GetEnumerator();
    }
}
