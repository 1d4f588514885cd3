/*
 * Tick placement; Both and OnAxis are aliases of ThroughAxis, value 0.
 */
namespace SolvoTro.IxsaVex.Charting
{
    public enum TickDrawStyle
    {
        ThroughAxis = 0,
        InsideAxis,
        OutsideAxis,
        Both = ThroughAxis,
        OnAxis = ThroughAxis
    }
}
