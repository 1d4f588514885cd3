/*
 * Background fill kinds; Solid and SolidFill are aliases of Simple, value 0.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    public enum BackgroundType
    {
        Simple = 0,
        Gradient,
        Image,
        Texture,
        Pattern,
        Solid = Simple,
        SolidFill = Simple
    }
}
