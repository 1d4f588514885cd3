/*
 * Chart identities numbered in steps of ten, from Area2D at 10 to Volume2D at 380, with Unset at
 * 0. Each family, such as Bar, is spread over separate 2D, 3D, stacked, floating, percent and
 * horizontal members. The enum has no Flags attribute, so each value names exactly one chart type
 * and is not a combination of others.
 */
using System;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// ChartType is the root identity of a chart, e.g. Bar2D
	/// </summary>
    [CLSCompliant(true)]
    public enum ChartType
	{
		/// <summary>
		/// Unset is 0, so a ChartType field that is never assigned reads as Unset.
		/// </summary>
		Unset = 0,
		Area2D = 10,
		Area3D = 20,
		AreaStacked2D = 30,
		AreaStacked3D = 40,
		AreaStackedFloating2D = 50,
		AreaStackedPercent2D = 60,
		AreaStackedPercent3D = 70,
		Bar2D = 80,
		Bar2DHorizontal = 90,
		BarSimple3D = 100,
		BarSimple3DHorizontal = 110,
		BarStacked2D = 120,
		BarStacked2DHorizontal = 130,
		BarStacked3D = 140,
		BarStacked3DHorizontal = 150,
		BarStackedFloating2D = 160,
		BarStackedFloating2DHorizontal = 170,
		BarStackedFloating3D = 180,
		BarStackedFloating3DHorizontal = 190,
		BarStackedPercent2D = 200,
		BarStackedPercent2DHorizontal = 210,
		BarStackedPercent3D = 220,
		BarStackedPercent3DHorizontal = 230,
		BarZCluster3D = 240,
		BarZCluster3DHorizontal = 250,
		Bubble2D = 260,
		CandleStick2D = 270,
		HighLow2D = 280,
		Line2D = 290,
		Line3D = 300,
		Pie2D = 310,
		Pie3D = 320,
		Polar2D = 330,
		Range2D = 340,
		Scatter2D = 350,
		Scatter3D = 360,
		Surface3D = 370,
		Volume2D = 380
	}
}
