/*
 * Internal axis decoration kinds; Tick is an alias of MajorTick, value 0.
 */
namespace SolvoTro.IxsaVex.Charting
{
    internal enum DecorType
    {
        MajorTick = 0,
        MinorTick = 1,
        GridLine = 2,
        Label = 3,
        Tick = MajorTick,
    }
}
