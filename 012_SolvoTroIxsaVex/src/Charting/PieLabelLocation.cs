/*
 * Pie label placement, either Inside (0) or Outside (1).
 */
namespace SolvoTro.IxsaVex.Charting
{
    public enum PieLabelLocation
    {
        Inside = 0,
        Outside
    }
}
