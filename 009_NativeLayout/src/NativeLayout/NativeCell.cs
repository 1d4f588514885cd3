/*
 * A four-byte native struct; Connect and Disconnect pass raw NativeCell pointers unchanged to
 * Module1.atj and Module1.ati.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.VisualC;

namespace NativeLayout
{
    /// <summary>
    /// Size = 4 pins the managed size to four bytes even though no fields are declared.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 4)]
    [MiscellaneousBits(64)]
    [DebugInfoInPDB]
    [NativeCppClass]
    internal struct NativeCell
    {
        [SpecialName]
        public static unsafe void Connect(NativeCell* cell, NativeCell* other)
        {
            Module1.atj(cell, other);
        }

        [SpecialName]
        public static unsafe void Disconnect(NativeCell* cell)
        {
            Module1.ati(cell);
        }
    }
}
