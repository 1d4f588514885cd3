/*
 * MarkerIconBase draws a legend entry's icon as a rectangle filled with the entry's color at the
 * legend's shared box position and size; MarkerIconArea adds nothing and keeps that drawing.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using SolvoTro.IxsaVex.Charting;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconBase.
	/// </summary>
	public class MarkerIconBase
	{
		internal LegendObject legendObject;
		/// <summary>
		/// This constructor leaves legendObject null; Paint and GetColor read it, so it must be
		/// assigned before either runs.
		/// </summary>
		public MarkerIconBase()
		{
		}
		public MarkerIconBase(LegendObject newLegendObject)
		{
			legendObject = newLegendObject;
		}

		public virtual void Paint(PaintEventArgs e)
		{
			Rectangle drawArea = new Rectangle(legendObject.GetLegend().boxLocation, legendObject.GetLegend().BoxSize);
			Graphics g = e.Graphics;	
			using(Brush brush = new SolidBrush(GetColor()))
				g.FillRectangle(brush, new Rectangle(drawArea.Location,drawArea.Size));
		}

		public virtual Color GetColor()
		{
			return legendObject.GetColor();
		}
	}

	/// <summary>
	/// Summary description for MarkerIconArea.
	/// </summary>
	public class MarkerIconArea : MarkerIconBase
	{
		public MarkerIconArea(LegendObject newLegendObject) : base (newLegendObject)
		{}
	}
}
