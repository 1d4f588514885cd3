/*
 * Symbol shapes with explicit values 0 to 4, Square first.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    public enum SymbolShape
    {
		Square = 0,
		Circle = 1,
		Triangle = 2,
		Diamond = 3,
		UpsideDownTriangle = 4
    }
}
