/*
 * Gradient directions numbered from 0 in declaration order. There are four vertical, four
 * horizontal, eight diagonal, four corner and two radial kinds, then ThreeDBubble at 22. Inserting
 * a member anywhere but the end renumbers every member after it.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    public enum GradientType
    {
        VerticalBottomUp = 0,
        VerticalTopDown,
        VerticalMiddleOut,
        VerticalEdgesIn,
        HorizontalLeftRight,
        HorizontalRightLeft,
        HorizontalMiddleOut,
        HorizontalEdgesIn,
        DiagonalBottomLeftUpStartAt,
        DiagonalBottomLeftUpEndAt,
        DiagonalBottomLeftUpMiddleOut,
        DiagonalBottomLeftUpEdgesIn,
        DiagonalTopLeftDownStartAt,
        DiagonalTopLeftDownEndAt,
        DiagonalTopLeftDownMiddleOut,
        DiagonalTopLeftDownEdgesIn,
        CornerFromTopLeft,
        CornerFromTopRight,
        CornerFromBottomRight,
        CornerFromBottomLeft,
        RadiallyCenterOut,
        RadiallyEdgesIn,
        ThreeDBubble,
    }
}
