/*
 * Binds a COM resource-picture collection. Find searches it by text, Create returns a picture
 * placed at an x, y point, and foreach iterates it.
 */
namespace Arena
{
    using System;
    using System.CodeDom.Compiler;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("90080AA2-17D0-11D0-BE81-0020AF0F614B"), TypeLibType(0x1040)]
    public interface IResourcePictures : IEnumerable
    {
        /// <summary>
        /// start defaults to 1 when it is left out, and text is passed as a BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020004)]
        int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);
        /// <summary>
        /// x and y are both required ints, and the result is marshaled back as an interface
        /// pointer.
        /// </summary>
        [DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        resourcePicture Create([In] int x, [In] int y);
        /// <summary>
        /// DispId -4 is the COM new-enum slot, and the marshaler wraps its IEnumVARIANT as an
        /// IEnumerator.
        /// </summary>
        [TypeLibFunc(1), DispId(-4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
    }
}
