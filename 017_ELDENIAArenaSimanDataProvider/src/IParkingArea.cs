/*
 * Wraps one parking area object from the COM server as a dual interface whose Parent leads back to
 * IParkingAreas. Its shape is read-only and is also the default member. Wait type, color and the
 * Rotate, Flip and Shift flags are read-write properties, and each setter hands the value straight
 * to the server.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Reflection;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// DefaultMember("Shape") and DispId 0 on Shape must stay in step, since .NET reflection
    /// resolves the default member through the attribute and late-bound COM callers through the
    /// DispId.
    /// </summary>
    [ComImport, Guid("90080AB1-17D0-11D0-BE81-0020AF0F614B"), TypeLibType(TypeLibTypeFlags.FOleAutomation | TypeLibTypeFlags.FDual), DefaultMember("Shape")]
    public interface IParkingArea
    {
        [DispId(0x60020000)]
        IArenaApp Application
        {
            [DispId(0x60020000), MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(0x60020001)]
        IParkingAreas Parent
        {
            [DispId(0x60020001), MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(0)]
        object Shape
        {
            [DispId(0), MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Ids jump from 0 to 0x60020004 here; each DispId must equal the one the server uses, so
        /// they cannot be renumbered to close the gap.
        /// </summary>
        [DispId(0x60020004)]
        smWaitType WaitType
        {
            [DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [param: In]
            [DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }

        /// <summary>
        /// Color travels as a plain 32-bit int, and the interface applies no range check of its
        /// own.
        /// </summary>
        [DispId(0x60020006)]
        int Color
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020006)]
            get;
            [param: In]
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020006)]
            set;
        }

        [DispId(0x60020007)]
        bool Rotate
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020007)]
            get;
            [param: In]
            [DispId(0x60020007), MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }

        [DispId(0x60020008)]
        bool Flip
        {
            [param: In]
            [DispId(0x60020008), MethodImpl(MethodImplOptions.InternalCall)]
            set;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020008)]
            get;
        }

        [DispId(0x60020009)]
        bool Shift
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020009)]
            get;
            [param: In]
            [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020009)]
            set;
        }
    }
}
