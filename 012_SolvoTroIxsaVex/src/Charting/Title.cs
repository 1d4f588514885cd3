using System;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The chart's title: an annotation text box, by default "Chart Title", centred in its rectangle.
	/// With AutoSizeText the font size is fitted to the rectangle on every paint.
	/// </summary>
	[CLSCompliant(true)]
	public class Title : Annotation
	{
		public Title()
		{
			propText = "Chart Title";
			propTooltipText = "Title";
		}
	}
}
