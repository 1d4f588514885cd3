/*
 * Binds an operand COM object; PickList is the only member declared here.
 */
namespace Arena
{
    using System;
    using System.CodeDom.Compiler;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [DefaultMember("Name"), TypeLibType(0x1040), ComImport, Guid("D2235D80-E4C7-11CF-96E7-0020AF6D0CAD")]
    public interface IOperand
    {
        /// <summary>
        /// The result comes back through an out VARIANT, so the caller receives it as object and
        /// must check or cast its type.
        /// </summary>
        [DispId(0x6002000c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void PickList([MarshalAs(UnmanagedType.Struct)] out object controlLabels);
    }
}
