/*
 * Placement effects: Center at 0, then Stretch and Tile.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    public enum PositionEffect
    {
        Center = 0,
        Stretch,
        Tile
    }
}
