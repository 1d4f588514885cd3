/*
 * Border kinds, from NoBorder at 0 through Simple and Texture.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    public enum BorderType
    {
        NoBorder = 0,
        Simple,
        Texture
    }
}
