/*
 * Axis identifiers; X and Y are 0 and 1, numbering jumps to 3 at XPrime, so no member is 2, and it
 * runs on to Z3D at 10.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    public enum AxisTypes
    {
        X = 0,
        Y,
        XPrime = 3,
        YPrime,
        Angle,
        Radius,
        Pie,
        X3D,
        Y3D,
        Z3D
    }
}
