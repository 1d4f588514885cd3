using System;
using System.ComponentModel;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Shows a Legend as an expandable object in property grids.
	/// </summary>
	public class LegendConverter : ExpandableObjectConverter
	{
	}
}
