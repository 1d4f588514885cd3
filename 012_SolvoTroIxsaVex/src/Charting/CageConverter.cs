using System;
using System.ComponentModel;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Shows a Cage as an expandable object in property grids.
	/// </summary>
	public class CageConverter : ExpandableObjectConverter
	{
	}
}
