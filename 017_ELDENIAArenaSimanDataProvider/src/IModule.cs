/*
 * Declares the dual COM interface through which .NET code reads and edits one module held by the
 * COM server. Definition links to an IModuleDefinition, Parent leads back to an IModules
 * collection, and operand values are read and written as BSTR strings through a string-keyed
 * indexer. Shape, Shapes, ToConnections and FromConnections come back as untyped interface
 * pointers, so callers must cast them to a matching interop type. Models and Clear carry the
 * hidden flag in the type library but stay callable.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Declaration order sets the vtable slots used by early-bound calls, so members must not be
    /// reordered or have new ones inserted between them.
    /// </summary>
    [ComImport, Guid("37FD9D50-DF3E-11CF-96E5-0020AF6D0CAD"), TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FDual)]
    public interface IModule
    {
        [DispId(0x60020000)]
        IArenaApp Application
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020000)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(0x60020001)]
        IModules Parent
        {
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020001)]
            get;
        }

        [DispId(0x60020002)]
        IModuleDefinition Definition
        {
            [DispId(0x60020002), MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// As the default member at DispId 0, this is what late-bound callers get when they use the
        /// module object as a value; the lowercase name is kept as declared.
        /// </summary>
        [DispId(0)]
        object shape
        {
            [return: MarshalAs(UnmanagedType.Interface)]
            [DispId(0), MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        [DispId(0x60020004)]
        object Shapes
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020004)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Both accessors share DispId 0x60020005, forming a property get and put pair keyed by
        /// operand name; names and values cross the boundary as BSTRs.
        /// </summary>
        [DispId(0x60020005)]
        string this[string operandName]
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020005)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [param: In, MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020005)]
            set;
        }

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020007)]
        void UpdateShapes();

        [DispId(0x60020008)]
        string Caption
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020008)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [param: In, MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020008)]
            set;
        }

        [DispId(0x6002000a)]
        object ToConnections
        {
            [DispId(0x6002000a), MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(0x6002000b)]
        object FromConnections
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002000b)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(0x6002000c)]
        IModels Models
        {
            [TypeLibFunc((short) 0x40), MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002000c)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc((short) 0x40), DispId(0x6002000d)]
        void Clear();
    }
}
