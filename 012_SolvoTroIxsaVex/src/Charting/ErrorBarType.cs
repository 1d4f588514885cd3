/*
 * Error bar modes, numbered from Off at 0 through UserDefined at 5.
 */
namespace SolvoTro.IxsaVex.Charting
{
    public enum ErrorBarType
    {
        Off = 0,
        Fixed,
        Percent,
        Standard,
        StandardDeviation,
        UserDefined
    }
}
