using System;
using System.ComponentModel;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Shows a TextPainter as an expandable object in property grids.
	/// </summary>
	public class TextPainterConverter : ExpandableObjectConverter
	{
	}
}
