/*
 * Describes a module's definition as the COM server reports it: a name, an operands object and two
 * flags, all read-only from .NET. An IModule reaches it through its Definition property. Name
 * doubles as the default member, with the DefaultMember attribute matching DispId 0, so late-bound
 * callers get the name when they use the object as a value.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Reflection;

namespace ELDENIA.Arena.SimanDataProvider
{
    [ComImport, TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FDual), Guid("8D07D925-CC9C-11CF-ABE1-F1615BB39860"), DefaultMember("Name")]
    public interface IModuleDefinition
    {
        [DispId(0x60020000)]
        IArenaApp Application
        {
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020000)]
            get;
        }

        [DispId(0x60020001)]
        object Parent
        {
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020001)]
            get;
        }

        [DispId(0)]
        string Name
        {
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0)]
            get;
        }

        /// <summary>
        /// Operands arrives as an untyped interface pointer and needs a cast to a matching interop
        /// type before use.
        /// </summary>
        [DispId(0x60020003)]
        object Operands
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020003)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(0x60020004)]
        bool Required
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020004)]
            get;
        }

        [DispId(0x60020005)]
        bool DataModule
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020005)]
            get;
        }
    }
}
