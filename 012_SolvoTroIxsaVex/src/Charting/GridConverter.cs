using System;
using System.ComponentModel;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Shows a Grid as an expandable object in property grids.
	/// </summary>
	public class GridConverter : ExpandableObjectConverter
	{
	}
}
