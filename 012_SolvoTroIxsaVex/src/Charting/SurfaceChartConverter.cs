using System;
using System.ComponentModel;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Shows a SurfaceChart as an expandable object in property grids.
	/// </summary>
	public class SurfaceChartConverter : ExpandableObjectConverter
	{
	}
}
