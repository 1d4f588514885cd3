/*
 * Axis selector from 0 to 2, with an explicit int base type.
 */
namespace SolvoTro.IxsaVex.Engine3D
{
    public enum AxisOrientation : int
    {
        xAxis = 0,
        yAxis = 1,
        zAxis = 2
    }
}
