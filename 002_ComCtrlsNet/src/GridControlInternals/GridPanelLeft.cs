namespace ComCtrlsNet.GridControlInternals
{
    using System;
    using System.Drawing;
    using System.Windows.Forms;

    /// <summary>
    /// Left grid panel which contains fixed rows and columns
    /// </summary>
    public class GridPanelLeft : GridPanel
    {
        /// <summary>
        /// Initializes a new instance of the GridPanelLeft class.
        /// </summary>
        /// <param name="gridContainer">The grid this panel is nested in</param>
        public GridPanelLeft(GridControl gridContainer) : base(gridContainer, true) { }

        public override Point GetScrollPosition()
        {
            // X stays 0: only the grid's vertical scroll is followed.
            return new Point(0, _gridControl.ScrollPosition.Y);
        }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            // Hands focus back to the owning grid so the panel never keeps it.
            GridControl.Focus();
        }
    }
}
