using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
    public class GridPanelTop : GridPanel
    {
        public GridPanelTop(GridControl gridContainer) : base(gridContainer, true)
        {
        }

        public override Point GetScrollPosition()
        {
            // The header row follows the grid horizontally but keeps Y at 0, so it stays in place
            // when the body scrolls vertically.
            return new Point(_gridControl.ScrollPosition.X, 0);
        }

        protected override void OnGotFocus(EventArgs e) // Note the virtual keyword in the base class.
        {
            base.OnGotFocus(e);
            // Putting the above line first ensures that the built-in handling of the event is preserved.
            this.GridControl.Focus();
        }
    }
}
