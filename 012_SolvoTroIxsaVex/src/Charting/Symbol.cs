using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The symbol drawn at a data point (and in the legend): a filled shape with an outline,
	/// Size pixels across, centred on Center.
	/// </summary>
	[CLSCompliant(true), TypeConverter(typeof(ExpandableObjectConverter))]
	public class Symbol : PropertyObject
	{
		internal SymbolShape propShape = SymbolShape.Square;
		internal int propSize = 8;
		internal Color propColor = Color.Blue;
		internal Color propOutlineColor = Color.Black;
		internal Point propCenter = Point.Empty;

		public SymbolShape Shape
		{
			get{return propShape;}
			set{propShape = value; FireChangedEvent();}
		}

		public int Size
		{
			get{return propSize;}
			set{propSize = value; FireChangedEvent();}
		}

		public Color Color
		{
			get{return propColor;}
			set{propColor = value; FireChangedEvent();}
		}

		public Color OutlineColor
		{
			get{return propOutlineColor;}
			set{propOutlineColor = value; FireChangedEvent();}
		}

		/// <summary>
		/// Where Paint(Graphics) draws the symbol.
		/// </summary>
		[Browsable(false)]
		public Point Center
		{
			get{return propCenter;}
			set{propCenter = value;}
		}

		/// <summary>
		/// Draws the symbol at Center.
		/// </summary>
		public void Paint(Graphics g)
		{
			int half = propSize / 2;
			PaintShape(g, new Rectangle(propCenter.X - half, propCenter.Y - half, propSize, propSize));
		}

		/// <summary>
		/// Draws the symbol filling the rectangle (the legend box).
		/// </summary>
		public void Paint(PaintEventArgs e, Rectangle rect)
		{
			PaintShape(e.Graphics, rect);
		}

		private void PaintShape(Graphics g, Rectangle r)
		{
			PointF[] points = null;
			float cx = r.X + r.Width / 2.0f;
			float cy = r.Y + r.Height / 2.0f;
			switch (propShape)
			{
				case SymbolShape.Triangle:
					points = new PointF[] { new PointF(cx, r.Top), new PointF(r.Right, r.Bottom), new PointF(r.Left, r.Bottom) };
					break;
				case SymbolShape.UpsideDownTriangle:
					points = new PointF[] { new PointF(r.Left, r.Top), new PointF(r.Right, r.Top), new PointF(cx, r.Bottom) };
					break;
				case SymbolShape.Diamond:
					points = new PointF[] { new PointF(cx, r.Top), new PointF(r.Right, cy), new PointF(cx, r.Bottom), new PointF(r.Left, cy) };
					break;
			}
			using (Brush brush = new SolidBrush(propColor))
			using (Pen pen = new Pen(propOutlineColor, 1))
			{
				if (points != null)
				{
					g.FillPolygon(brush, points);
					g.DrawPolygon(pen, points);
				}
				else if (SymbolShape.Circle == propShape)
				{
					g.FillEllipse(brush, r);
					g.DrawEllipse(pen, r);
				}
				else
				{
					g.FillRectangle(brush, r);
					g.DrawRectangle(pen, r);
				}
			}
		}
	}
}
