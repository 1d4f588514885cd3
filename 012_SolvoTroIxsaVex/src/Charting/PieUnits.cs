/*
 * Pie amounts given as Value (0) or Percent (1).
 */
namespace SolvoTro.IxsaVex.Charting
{
    public enum PieUnits
    {
        Value = 0,
        Percent
    }
}
