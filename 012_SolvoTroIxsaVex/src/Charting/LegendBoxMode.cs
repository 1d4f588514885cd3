/*
 * Legend display modes: IconsOn at 0, then BoxesOn, then Off at 2.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    public enum LegendBoxMode
    {
        IconsOn = 0,
        BoxesOn,
        Off
    }
}
