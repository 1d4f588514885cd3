using System;
using System.Collections;
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting
{
	public partial class Legend
	{
		/// <summary>
		/// One column of entries, each with its icon left of its name.
		/// </summary>
		public Legend() : this(1, LegendBoxAlignment.LeftCenter, new Size(14, 14))
		{
		}

		private void CommonConstructorDefaults()
		{
			this.boxMode = LegendBoxMode.IconsOn;
			this.legendObjects = new ArrayList();
			this.legendObjectSize = new Size(0, 0);
			this.textPainter = new TextPainter();
			this.textPainter.HorizontalAlignment = StringAlignment.Near;
			this.textPainter.VerticalAlignment = StringAlignment.Center;
			this.textPainter.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(HandleMyTextPainterEvent);
		}

		/// <summary>
		/// Lays the entries out in NumberOfColumns columns (one row with DisplayHorizontal) within
		/// the margins; an entry is never taller than twice its box or text, so few entries stay
		/// together at the top. The boxes are then aligned within the entries.
		/// </summary>
		internal void ResizeLegendObjects()
		{
			if (legendObjects == null || legendObjects.Count == 0)
				return;
			int count = legendObjects.Count;
			int columns = displayHorizontal ? count : Math.Min(numColumns, count);
			int rows = (count + columns - 1) / columns;
			int width = Math.Max(1, (Size.Width - propMarginLeft - propMarginRight) / columns);
			int height = Math.Max(1, (Size.Height - propMarginTop - propMarginBottom) / rows);
			int lineHeight = Math.Max(boxSize.Height, textPainter.Font.Height);
			height = Math.Min(height, 2 * lineHeight);
			legendObjectSize = new Size(width, height);
			for (int i = 0; i < count; i++)
			{
				LegendObject lo = (LegendObject)legendObjects[i];
				lo.Location = new Point(propMarginLeft + (i % columns) * width, propMarginTop + (i / columns) * height);
				lo.Size = legendObjectSize;
			}
			AlignBoxes();
		}

		/// <summary>
		/// Places the box within an entry by BoxAlignment (left, centre or right; top, centre or
		/// bottom) and gives the text the rest of the entry beside (or, centred, above or below) it.
		/// </summary>
		private void AlignBoxes()
		{
			const int pad = 3;
			Size s = legendObjectSize;
			int x = 0, y = (s.Height - boxSize.Height) / 2;
			switch (boxAlignment)
			{
				case LegendBoxAlignment.LeftTop:      x = 0; y = 0; break;
				case LegendBoxAlignment.LeftBottom:   x = 0; y = s.Height - boxSize.Height; break;
				case LegendBoxAlignment.CenterTop:    x = (s.Width - boxSize.Width) / 2; y = 0; break;
				case LegendBoxAlignment.CenterBottom: x = (s.Width - boxSize.Width) / 2; y = s.Height - boxSize.Height; break;
				case LegendBoxAlignment.RightTop:     x = s.Width - boxSize.Width; y = 0; break;
				case LegendBoxAlignment.RightCenter:  x = s.Width - boxSize.Width; break;
				case LegendBoxAlignment.RightBottom:  x = s.Width - boxSize.Width; y = s.Height - boxSize.Height; break;
			}
			boxLocation = new Point(x, Math.Max(0, y));
			switch (boxAlignment)
			{
				case LegendBoxAlignment.CenterTop:
					textRectangle = new Rectangle(0, boxSize.Height + pad, s.Width, Math.Max(1, s.Height - boxSize.Height - pad));
					break;
				case LegendBoxAlignment.CenterBottom:
					textRectangle = new Rectangle(0, 0, s.Width, Math.Max(1, s.Height - boxSize.Height - pad));
					break;
				case LegendBoxAlignment.RightTop:
				case LegendBoxAlignment.RightCenter:
				case LegendBoxAlignment.RightBottom:
					textRectangle = new Rectangle(0, 0, Math.Max(1, s.Width - boxSize.Width - pad), s.Height);
					break;
				default:
					textRectangle = new Rectangle(boxSize.Width + pad, 0, Math.Max(1, s.Width - boxSize.Width - pad), s.Height);
					break;
			}
		}
	}
}
