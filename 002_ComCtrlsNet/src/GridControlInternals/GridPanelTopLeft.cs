using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
    public class GridPanelTopLeft : GridPanel
    {
        public GridPanelTopLeft(GridControl gridContainer) : base(gridContainer, true)
        {
        }

        public override Point GetScrollPosition()
        {
            // The corner cell never scrolls on either axis, so its offset is always the origin.
            return new Point(0, 0);
        }
        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            // Putting the above line first ensures that the built-in handling of the event is preserved.
            this.GridControl.Focus();
        }
    }
}
