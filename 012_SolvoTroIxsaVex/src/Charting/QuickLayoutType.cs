/*
 * Frame layouts numbered in steps of ten, from None at 10 to 110. No member is 0, so a
 * default-initialized QuickLayoutType holds a value outside the named set rather than None.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Layout of elements on frame
	/// </summary>
    [CLSCompliant(true)]
    public enum QuickLayoutType
    {
        None = 10,
        LayoutGridLeftTitleTopLegendBottom = 20,
        LayoutGridRightTitleTopLegendLeft = 30, 
 		LayoutGridLeftTitleBottomLegendRight = 40,
 		LayoutGridRightTitleBottomLegendLeft = 50, 
 		LayoutGridMiddleTitleTopLegendBottom = 60,
 		LayoutGridMiddleTitleBottomLegendTop = 70, 
 		LayoutGridBottomTitleTopLegendMiddle = 80,
 		LayoutGridBottomTitleMiddleLegendTop = 90,
 		LayoutGridTopTitleMiddleLegendBottom = 100,
 		LayoutGridTopTitleBottomLegendMiddle = 110,
	}
}
