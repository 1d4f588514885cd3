/*
 * Axis scale choices; None shares the value 0 with ZeroOrigin.
 */
namespace SolvoTro.IxsaVex.Charting
{
    public enum AxisScaleType
    {
        ZeroOrigin = 0,
        BestFit = 1,
        UserDefined = 2,
        None = ZeroOrigin
    }
}
