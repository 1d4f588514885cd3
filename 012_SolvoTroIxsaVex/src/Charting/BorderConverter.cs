using System;
using System.ComponentModel;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Shows a Border as an expandable object in property grids.
	/// </summary>
	public class BorderConverter : ExpandableObjectConverter
	{
	}
}
