/*
 * Binds a panel COM object whose default member is Name; Detach is the only call declared here.
 */
namespace Arena
{
    using System;
    using System.CodeDom.Compiler;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, TypeLibType(0x1040), DefaultMember("Name"), Guid("8D07D923-CC9C-11CF-ABE1-F1615BB39860")]
    public interface IPanel
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020004)]
        void Detach();
    }
}
