/*
 * Internal fill outline kinds: Rect at 0, then Ellipse, Path and Pie.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    internal enum FillShape
    {
        Rect = 0,
        Ellipse,
        Path,
        Pie
    }
}
