/*
 * A flat button fills the control and shows the current colour as its background; a click opens a
 * colour dialog preset to that colour. The control takes the new colour and raises
 * ColorChangedEvent only when the user confirms a different colour. Setting Color in code updates
 * the swatch but raises no event.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A colour swatch button: clicking it opens the colour dialog; a new colour is shown and
	/// reported by ColorChangedEvent.
	/// </summary>
	public class IxsaVexColorChooserCtrl : UserControl
	{
		public delegate void ColorChangedEventHandler(object sender, EventArgs e);
		public event ColorChangedEventHandler ColorChangedEvent;

		private Button swatchButton;
		private Color color = Color.Black;

		public IxsaVexColorChooserCtrl()
		{
			this.swatchButton = new Button();
			this.swatchButton.Dock = DockStyle.Fill;
			this.swatchButton.FlatStyle = FlatStyle.Flat;
			this.swatchButton.BackColor = color;
			this.swatchButton.Click += new EventHandler(this.swatchButton_Click);
			this.Controls.Add(this.swatchButton);
			this.Size = new Size(102, 24);
		}

		public Color Color
		{
			get{return color;}
			set
			{
				color = value;
				swatchButton.BackColor = value;
			}
		}

		private void swatchButton_Click(object sender, EventArgs e)
		{
			using (ColorDialog dlg = new ColorDialog())
			{
				dlg.Color = color;
				// Cancelling, or confirming the same colour, leaves the control unchanged and
				// raises nothing.
				if (dlg.ShowDialog(this) == DialogResult.OK && dlg.Color != color)
				{
					this.Color = dlg.Color;
					if (ColorChangedEvent != null)
						ColorChangedEvent(this, EventArgs.Empty);
				}
			}
		}
	}
}
