/*
 * A panel bound to a TabControlCore that paints only a one-pixel black line along its top edge,
 * and only when the tab control shows its tabs at the bottom and has child controls.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
	
namespace ComCtrlsNet
{
	public class ButtonPanel : Panel
	{
		private TabControlCore parentTab;

		[Obsolete("Do not use this constructor. For use by VS.NET designer only.")]
		private ButtonPanel(Control parent)
		{
		}

		public ButtonPanel(TabControlCore parent)
		{
			this.parentTab = parent; 
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			if (parentTab.TabsPosition == TabsPositionType.Bottom && parentTab.TabCoreInternal.Controls.Count > 0)
			{
				e.Graphics.DrawLine(new Pen(Color.Black, 1), 0, 0, this.Width, 0);
			}
		}
	
	}

}
