using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// Maps between control coordinates of a panel and document coordinates of the grid, given the
	/// scroll position (a document point shown at the panel's top-left) and the zoom in percent.
	/// </summary>
	public static class Transformations
	{
		/// <summary>
		/// Document to control: scale by zoom, then move the scroll position to the origin.
		/// </summary>
		public static Matrix GetDocumentToControlMatrix(Point scrollPosition, int zoom)
		{
			Matrix m = new Matrix();
			m.Scale(zoom / 100f, zoom / 100f);
			m.Translate(-scrollPosition.X, -scrollPosition.Y);
			return m;
		}

		/// <summary>
		/// Control to document: the inverse of GetDocumentToControlMatrix.
		/// </summary>
		public static Matrix GetControlToDocumentMatrix(Point scrollPosition, int zoom)
		{
			Matrix m = GetDocumentToControlMatrix(scrollPosition, zoom);
			m.Invert();
			return m;
		}

		public static Point TransformPoint(Matrix m, Point p)
		{
			Point[] pts = new Point[] { p };
			m.TransformPoints(pts);
			return pts[0];
		}

		public static PointF TransformPoint(Matrix m, PointF p)
		{
			PointF[] pts = new PointF[] { p };
			m.TransformPoints(pts);
			return pts[0];
		}

		public static PointF TransformPoint(Matrix m, float x, float y)
		{
			return TransformPoint(m, new PointF(x, y));
		}

		public static Rectangle TransformRect(Matrix m, Rectangle r)
		{
			return Rectangle.Round(TransformRect(m, (RectangleF)r));
		}

		public static RectangleF TransformRect(Matrix m, RectangleF r)
		{
			PointF[] pts = new PointF[] { r.Location, new PointF(r.Right, r.Bottom) };
			m.TransformPoints(pts);
			return RectangleF.FromLTRB(Math.Min(pts[0].X, pts[1].X), Math.Min(pts[0].Y, pts[1].Y),
				Math.Max(pts[0].X, pts[1].X), Math.Max(pts[0].Y, pts[1].Y));
		}
	}
}
