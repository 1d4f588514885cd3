/*
 * Legend box placements numbered 0 to 7; Left is an alias of LeftCenter.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    public enum LegendBoxAlignment
    {
		LeftTop = 0,
		LeftCenter,
		LeftBottom,
		CenterTop,
		CenterBottom,
		RightTop,
		RightCenter,
		RightBottom,
		Left = LeftCenter
    }
}
