/*
 * A focusable tab-stop panel of the grid that takes keyboard focus. It paints a solid colour
 * showing whether it has focus and ignores mouse moves. When focus changes it repaints the whole
 * GridControl, and it tells the grid when focus arrives.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
	public class GridPanelHidden : GridPanel
	{
		public GridPanelHidden(GridControl gridContainer): base(gridContainer, false)
		{
			this.TabStop = true;
			this.TabIndex = 0;
			this.SetStyle(ControlStyles.Selectable, true);
		}

		public override Point GetScrollPosition()
		{
			// This panel has no scroll position, so asking for one throws.
			throw new NotSupportedException("GetScrollPosition is not supported on HiddenControl");
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			if (this.Focused)
				e.Graphics.FillRectangle(Brushes.Yellow, e.ClipRectangle);
			else
				e.Graphics.FillRectangle(Brushes.Brown, e.ClipRectangle);
		}

		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown (e);
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
		}

		protected override void OnGotFocus(EventArgs e)
		{
			base.OnGotFocus (e);
			
			// Invalidate(true) repaints child controls too, so the focus change shows across the
			// whole grid.
			this.GridControl.Invalidate(true);
			this.GridControl.ControlGotFocus();
		}

		protected override void OnLostFocus(EventArgs e)
		{
			base.OnLostFocus (e);
			this.GridControl.Invalidate(true);
		}
	}
}
