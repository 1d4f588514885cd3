/*
 * Binds a single data item whose Delete and Register calls go straight to the COM object by
 * dispatch ID.
 */
namespace Arena
{
    using System;
    using System.CodeDom.Compiler;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [DefaultMember("Name"), TypeLibType(0x1040), ComImport, Guid("1BADD512-F02E-442E-AF0B-0EE27BF9AAD8")]
    public interface IOPCDataItem
    {
        [DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Delete();
        /// <summary>
        /// TypeLibFunc 0x40 hides Register in the type library, but it still binds and can be
        /// called normally.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020011), TypeLibFunc(0x40)]
        void Register();
    }
}
