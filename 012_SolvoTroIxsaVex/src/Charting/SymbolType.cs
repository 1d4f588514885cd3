/*
 * Chooses between the Shape (0) and Pattern (1) symbol kinds.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    public enum SymbolType
    {
        Shape = 0,
        Pattern
    }
}
