/*
 * Trend calculations numbered 0 to 16 in declaration order, from Mean to MovingAverageEndPoint.
 * Only Mean has an explicit value, so the order alone fixes every other number.
 */
namespace SolvoTro.IxsaVex.Charting
{
    public enum TrendType
    {
        Mean = 0,
        MinMax,
        StandardDeviation,
        VariableOrderPolynomial,
        Logarithmic,
        ExponentialOne,
        ExponentialTwo,
        Power,
        InverseOne,
        InverseTwo,
        InverseThree,
        InverseFour,
        InverseFive,
        SplineFit,
        MovingAverageBegPoint,
        MovingAverageMidPoint,
        MovingAverageEndPoint
    }
}
