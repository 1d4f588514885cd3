using System;
using System.ComponentModel;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Shows a CageWall as an expandable object in property grids.
	/// </summary>
	public class CageWallConverter : ExpandableObjectConverter
	{
	}
}
