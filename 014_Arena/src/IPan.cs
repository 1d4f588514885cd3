/*
 * Binds a COM interface that offers symbol lookup, user-stub setup by class and interface
 * identifiers, and an indexed double parameter.
 */
namespace Arena
{
    using System;
    using System.CodeDom.Compiler;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Flags 0x1050 add the hidden bit to the dual and dispatchable bits used on the sibling
    /// interfaces.
    /// </summary>
    [TypeLibType(0x1050), ComImport, Guid("C943E821-A37B-11D2-A38F-008048C5738E")]
    public interface IPan
    {
        /// <summary>
        /// index1 and index2 default to 0 when they are left out.
        /// </summary>
        [DispId(0x60020008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int SymbolNumber([In, MarshalAs(UnmanagedType.BStr)] string symbolString, [In] int index1 = 0, [In] int index2 = 0);
        /// <summary>
        /// Both Guids are passed by reference, and the result arrives as a raw IUnknown that the
        /// caller must cast.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020009)]
        [return: MarshalAs(UnmanagedType.IUnknown)]
        object SetUserStub([In] int options, [In] ref Guid clsid, [In] ref Guid iid);
        /// <summary>
        /// SpecialName and the DispId it shares with get_ParamaterR make this pair one indexed
        /// property, which C# calls as plain methods.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x6002000c)]
        void set_ParamaterR([In] int nParamater, [In] double pValueOut);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x6002000c)]
        double get_ParamaterR([In] int nParamater);
    }
}
