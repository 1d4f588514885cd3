/*
 * Declares the COM collection of models. Add and Open return Model interfaces, Find searches from
 * start, which defaults to 1, Close acts on the collection itself, and foreach walks the models.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
namespace Arena
{
    [TypeLibType(4160)]
    [Guid("D2235D82-E4C7-11CF-96E7-0020AF6D0CAD")]
    [ComImport]
    public interface IModels : IEnumerable
    {
        [DispId(0x60020004)]
        int Find([In] smFindType findType, [MarshalAs(UnmanagedType.BStr), In] string text, [In] int start = 1);
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60020005)]
        Model Add();
        /// <summary>
        /// The name is passed as a BSTR, and the result comes back as a COM interface pointer
        /// wrapped as Model.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60020006)]
        Model Open([MarshalAs(UnmanagedType.BStr), In] string Name);
        [DispId(0x60020007)]
        void Close();
        [TypeLibFunc(1)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", MarshalCookie="")]
        new IEnumerator GetEnumerator();
        /// <summary>
        /// Flag 0x40 hides OpenEx from type-library browsers, but it can still be called. It takes
        /// an smModelsOpenExType alongside the name.
        /// </summary>
        [TypeLibFunc(0x40)]
        [DispId(0x60020008)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Model OpenEx([MarshalAs(UnmanagedType.BStr), In] string Name, [In] smModelsOpenExType openType);
    }
}
