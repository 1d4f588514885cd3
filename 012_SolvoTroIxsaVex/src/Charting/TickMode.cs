/*
 * Tick modes; OnNearestInterval is an alias of OnStartAtZero, value 1.
 */
namespace SolvoTro.IxsaVex.Charting
{
    public enum TickMode
    {
        Off = 0,
        OnStartAtZero,
        OnStartAtMinValue,
        OnNearestInterval = OnStartAtZero
    }
}
