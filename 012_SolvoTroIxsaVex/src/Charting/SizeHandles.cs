using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using System.Drawing.Drawing2D;
using System.Collections;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Implements support for resizing via resizing handles similiar to Visual Basic
	/// but without the drag and drop feature.
	/// </summary>
	public class SizeHandles
	{
		/// <summary>
		/// Holds one GraphicsPath per handle, indexed by the SizeHandle value, so the enum order is
		/// the array order.
		/// </summary>
		ArrayList handleArray = new ArrayList();
		private const int handleHalfSize = 5;

		/// <summary>
		/// Constructor initializes items.
		/// </summary>
		public SizeHandles()
		{
			handleArray = new ArrayList();
			// Left (7) is the highest value, so eight paths are created at indices 0 to 7; None
			// (-1) has no entry.
			for (int i = 0; i <= (int)SizeHandle.Left; i++)
				handleArray.Add(new GraphicsPath());
		}

		/// <summary>
		/// Calculates the handle locations for a specified point origin and size.
		/// </summary>
		public void CalcHandles(Point p, Size s)
		{
			// Handles start 2 pixels in from the origin, and each corner moves by size minus
			// handleHalfSize. Example: p=(0,0), s=(100,60) gives UpperLeft (2,2), UpperRight (97,2),
			// LowerRight (97,57), LowerLeft (2,57).
			Point l = new Point(p.X + 2, p.Y + 2);
			CreatePath(l, SizeHandle.UpperLeft);
			l.X += s.Width - handleHalfSize;
			CreatePath(l, SizeHandle.UpperRight);
			l.Y += s.Height - handleHalfSize;
			CreatePath(l, SizeHandle.LowerRight);
			l.X -= s.Width - handleHalfSize;
			CreatePath(l, SizeHandle.LowerLeft);
			// Edge handles are centred. With the same example: Top (49,1), Bottom (49,59), Left
			// (1,29), Right (99,29).
			l.X = p.X + 2 + (s.Width - handleHalfSize)/2;        // Center
			l.Y = p.Y + 2 - 1;
			CreatePath(l, SizeHandle.Top);
			l.Y += s.Height - handleHalfSize + 3;
			CreatePath(l, SizeHandle.Bottom);
			l.X = p.X + 2 - 1;
			l.Y = p.Y + 2 + (s.Height - handleHalfSize)/2;
			CreatePath(l, SizeHandle.Left);
			l.X += s.Width - handleHalfSize + 3;
			CreatePath(l, SizeHandle.Right);
		}
		/// <summary>
		/// Corner handles are 10x10 squares centred on p; CloseFigure adds the fourth side. Edge
		/// handles are triangles whose tip lies 7 pixels out, pointing away from the chart.
		/// </summary>
		private void CreatePath(Point p, SizeHandle h)
		{
			GraphicsPath path = (GraphicsPath)handleArray[(int)h];
			// Reset makes repeated CalcHandles calls replace the old shape instead of adding
			// figures to it.
			path.Reset();
			switch (h)
			{
				case SizeHandle.UpperLeft:
				case SizeHandle.UpperRight:
				case SizeHandle.LowerRight:
				case SizeHandle.LowerLeft:
					path.AddLine(p.X - handleHalfSize, p.Y - handleHalfSize, p.X + handleHalfSize, p.Y - handleHalfSize);
					path.AddLine(p.X + handleHalfSize, p.Y - handleHalfSize, p.X + handleHalfSize, p.Y + handleHalfSize);
					path.AddLine(p.X + handleHalfSize, p.Y + handleHalfSize, p.X - handleHalfSize, p.Y + handleHalfSize);
					break;
				case SizeHandle.Top:
					path.AddLine(p.X, p.Y - handleHalfSize - 2, p.X + handleHalfSize, p.Y + handleHalfSize);
					path.AddLine(p.X + handleHalfSize, p.Y + handleHalfSize, p.X - handleHalfSize, p.Y + handleHalfSize);
					break;
				case SizeHandle.Bottom:
					path.AddLine(p.X, p.Y + handleHalfSize + 2, p.X - handleHalfSize, p.Y - handleHalfSize);
					path.AddLine(p.X - handleHalfSize, p.Y - handleHalfSize, p.X + handleHalfSize, p.Y - handleHalfSize);
					break;
				case SizeHandle.Right:
					path.AddLine(p.X + handleHalfSize + 2, p.Y, p.X - handleHalfSize, p.Y + handleHalfSize);
					path.AddLine(p.X - handleHalfSize, p.Y + handleHalfSize, p.X - handleHalfSize, p.Y - handleHalfSize);
					break;
				case SizeHandle.Left:
					path.AddLine(p.X - handleHalfSize - 2, p.Y, p.X + handleHalfSize, p.Y + handleHalfSize);
					path.AddLine(p.X + handleHalfSize, p.Y + handleHalfSize,p.X + handleHalfSize, p.Y - handleHalfSize);
					break;
			}
			path.CloseFigure();
		}

		/// <summary>
		/// Paints the handles fill color of black.
		/// </summary>
		public void Paint(Graphics g, PaintEventArgs e)
		{
			using (Brush solidBrush = new SolidBrush(Color.Black))
			{
				for (int i = 0; i <= (int)SizeHandle.Left; i++)
					g.FillPath(solidBrush, (GraphicsPath)handleArray[i]);
			}
		}

		/// <summary>
		/// Gets the cursor to display base on the specified point.
		/// </summary>
		public Cursor GetCursor(Point p)
		{
			SizeHandle h = IsPointInHandle(p);
			if (h != SizeHandle.None)
			{
				// Corner handles get the four-way SizeAll cursor, not a diagonal one.
				if (h  == SizeHandle.LowerLeft ||
					h == SizeHandle.LowerRight ||
					h == SizeHandle.UpperLeft ||
					h == SizeHandle.UpperRight)
					return Cursors.SizeAll;  
				if (h  == SizeHandle.Top ||
					h == SizeHandle.Bottom)
					return Cursors.SizeNS;  
				if (h  == SizeHandle.Left ||
					h == SizeHandle.Right)
					return Cursors.SizeWE;
			}
			// Returned when the point is over no handle.
			return null;
		}

		/// <summary>
		/// Reports if a point is in a sizing handle.
		/// </summary>
		public SizeHandle IsPointInHandle(Point p)
		{
			// Paths are tested in enum order and the first hit wins, so where handles overlap on a
			// small chart a corner beats an edge handle.
			for (int i = 0; i <= (int)SizeHandle.Left; i++)
				if (((GraphicsPath)handleArray[i]).IsVisible(p))
					return (SizeHandle)i;
			return SizeHandle.None;
		}
	}
}
