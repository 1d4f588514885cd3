/*
 * Binds a named-view COM object for managed code. Each call below has no managed body: the runtime
 * routes it to the COM object by its dispatch ID.
 */
namespace Arena
{
    using System;
    using System.CodeDom.Compiler;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// TypeLibType 0x1040 marks the interface as dual and dispatchable, so its methods can be
    /// called early-bound or late-bound.
    /// </summary>
    [ComImport, TypeLibType((short) 0x1040), Guid("038FE2F3-21E7-11D0-BE8D-0020AF0F614B")]
    public interface INamedView
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60020002)]
        void Delete();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6002000e)]
        void Print();
        [DispId(0x6002000f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void PrintOut();
    }
}
