/*
 * Builds small transparent bitmaps with GDI+ when first asked for and keeps each in a static
 * field. The four sort-sign properties share Triangle and differ only in direction and color,
 * while the row header icon is drawn inline.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// The small images the header cells draw: the sort signs of the first (black) and the
	/// further (gray) sort columns, and the row header icon. Each is drawn once, on first use.
	/// </summary>
	internal static class GraphicalResMan
	{
		/// <summary>
		/// Each field stays null until its property is first read, and that read stores the bitmap
		/// returned on every later read.
		/// </summary>
		private static Image _sortAscendingSign;
		private static Image _sortAscendingSign2;
		private static Image _sortDescendingSign;
		private static Image _sortDescendingSign2;
		private static Image _leftHeaderIcon;

		public static Image SortAscendingSign
		{
			get { return _sortAscendingSign ?? (_sortAscendingSign = Triangle(true, Color.Black)); }
		}

		public static Image SortAscendingSign2
		{
			get { return _sortAscendingSign2 ?? (_sortAscendingSign2 = Triangle(true, Color.Gray)); }
		}

		public static Image SortDescendingSign
		{
			get { return _sortDescendingSign ?? (_sortDescendingSign = Triangle(false, Color.Black)); }
		}

		public static Image SortDescendingSign2
		{
			get { return _sortDescendingSign2 ?? (_sortDescendingSign2 = Triangle(false, Color.Gray)); }
		}

		public static Image LeftHeaderIcon
		{
			get
			{
				if (_leftHeaderIcon == null)
				{
					// The points (2,0), (6,4) and (2,8) make a triangle pointing right, with its
					// tip on the middle row 4.
					Bitmap bmp = new Bitmap(8, 8);
					using (Graphics g = Graphics.FromImage(bmp))
					{
						g.Clear(Color.Transparent);
						g.FillPolygon(Brushes.DimGray, new Point[] { new Point(2, 0), new Point(6, 4), new Point(2, 8) });
					}
					_leftHeaderIcon = bmp;
				}
				return _leftHeaderIcon;
			}
		}

		private static Image Triangle(bool up, Color color)
		{
			// The 9 by 6 bitmap fits points from x 0 to 8 and y 0 to 5, so the apex at x 4 is
			// centered.
			Bitmap bmp = new Bitmap(9, 6);
			// Only the Graphics and the brush are disposed here; the bitmap is returned and kept
			// by the caller.
			using (Graphics g = Graphics.FromImage(bmp))
			using (Brush b = new SolidBrush(color))
			{
				g.Clear(Color.Transparent);
				// An up sign has its apex at (4,0) and its base on the bottom row 5; a down sign
				// is the mirror image.
				Point[] pts = up
					? new Point[] { new Point(0, 5), new Point(4, 0), new Point(8, 5) }
					: new Point[] { new Point(0, 0), new Point(4, 5), new Point(8, 0) };
				g.FillPolygon(b, pts);
			}
			return bmp;
		}
	}
}
