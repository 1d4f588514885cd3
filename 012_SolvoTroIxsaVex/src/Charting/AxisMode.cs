/*
 * Lists axis modes; Index, Scalar and Position are aliases of Category (0), and None is -1.
 */
namespace SolvoTro.IxsaVex.Charting
{
    public enum AxisMode
    {
        Category = 0,
        Date = 1,
        ValueLinear = 2,
        ValueLog = 3,
        Index = Category,
        Scalar = Category,
        Position = Category,
        None = -1,
    }
}
