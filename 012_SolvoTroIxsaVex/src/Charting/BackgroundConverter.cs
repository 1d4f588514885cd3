using System;
using System.ComponentModel;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Shows a Background as an expandable object in property grids.
	/// </summary>
	public class BackgroundConverter : ExpandableObjectConverter
	{
	}
}
