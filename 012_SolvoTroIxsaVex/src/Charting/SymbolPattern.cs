/*
 * Pattern symbols, numbered from PlusSign at 0 through PlusFilledCircle at 4.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    public enum SymbolPattern
    {
        PlusSign = 0,
        X,
        PlusFilledDiamond,
        XFilledSquared,
        PlusFilledCircle,
    }
}
