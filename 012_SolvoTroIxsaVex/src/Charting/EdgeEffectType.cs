/*
 * Edge effects numbered 0 to 5, with NoEdgeEffect at 0.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    public enum EdgeEffectType
    {
        NoEdgeEffect = 0,
        DropShadow = 1,
        GradientDropShadow = 2,
        Raised = 3,
        Lowered = 4,
        Fade = 5,
    }
}
