using System;
using System.ComponentModel;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Shows a Chart as an expandable object in property grids.
	/// </summary>
	public class ChartConverter : ExpandableObjectConverter
	{
	}
}
