/*
 * Binds a COM collection of resource picture states. Its only member is GetEnumerator, so managed
 * code can walk it with foreach but cannot search it or create items through this interface.
 */
namespace Arena
{
    using System;
    using System.CodeDom.Compiler;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("0F0CFC0C-02ED-4220-B73A-DCED15614234"), TypeLibType(0x1040), ComImport]
    public interface IResourcePictureStates : IEnumerable
    {
        /// <summary>
        /// DispId -4 is the COM new-enum slot, and the custom marshaler wraps the returned
        /// IEnumVARIANT as an IEnumerator.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-4), TypeLibFunc(1)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
    }
}
