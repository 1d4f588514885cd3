using System;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Edits a TextPainter (font, colour, alignment) in place in a property grid.
	/// </summary>
	public class TextFormatDlg : PropertyGridForm
	{
		public TextFormatDlg(TextPainter textFormat)
		{
			this.propertyGrid1.SelectedObject = textFormat;
			this.Text = "Text Format";
		}
	}
}
