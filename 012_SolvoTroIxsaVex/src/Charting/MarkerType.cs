/*
 * Marker kinds by chart family; Automatic and None both alias CurChartType at 0, so these three
 * values cannot be told apart.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    public enum MarkerType
    {
        CurChartType = 0,
        Bar,
        Line,
        Scatter,
        Area,
        Pie,
        Stick,
        Range,
        HighLow,
        CandleStick,
        Bubble,
        Polar,
        Automatic = CurChartType,
        None = CurChartType
    }
}
