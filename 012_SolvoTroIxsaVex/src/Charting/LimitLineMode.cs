/*
 * Which limit lines show: Off, HighLine, LowLine, or Both at 3.
 */
namespace SolvoTro.IxsaVex.Charting
{
    public enum LimitLineMode
    {
        Off = 0,
        HighLine,
        LowLine,
        Both
    }
}
