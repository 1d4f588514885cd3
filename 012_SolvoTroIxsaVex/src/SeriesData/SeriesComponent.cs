/*
 * Series value components numbered 0 to 9, with X first and Label last.
 */
using System;

namespace SolvoTro.IxsaVex.SeriesData
{
    [CLSCompliant(true)]
    public enum SeriesComponent
	{
		X = 0,
		Y,
		Z,
		Angle,
		Radius,
		Open,
		High,
		Low,
		Close,
		Label
	}
}
