/*
 * Serves as the table-area panel of a GridControl. It reports the grid's full scroll offset and
 * passes focus on to the owning grid. During a drag, it scrolls the grid by one small-scroll step
 * for each drag-over event while the pointer is within 10 pixels of an edge.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
    public class GridPanelTable : GridPanel
    {
        public GridPanelTable(GridControl gridContainer) : base(gridContainer, true)
        {
        }

        /// <summary>
        /// Unlike the header panels, this passes both axes of the grid's offset through unchanged.
        /// </summary>
        public override Point GetScrollPosition()
        {
            return _gridControl.ScrollPosition;
        }
        protected override void OnDragOver(DragEventArgs drgevent)
        {
            base.OnDragOver(drgevent);
            int scrollMargin = 10;
            // Drag coordinates arrive in screen space, so they are converted before comparing
            // against the panel's size.
            Point pointClientCoords = this.PointToClient(new Point(drgevent.X, drgevent.Y));
            // The horizontal and vertical checks are independent, so a corner position scrolls
            // both axes. For example, X=5 subtracts SmallScroll.Width from the grid's X offset.
            if (pointClientCoords.X < scrollMargin)
            {
                this.GridControl.ScrollPosition = new Point(this.GridControl.ScrollPosition.X - this.GridControl.SmallScroll.Width, this.GridControl.ScrollPosition.Y);
            }
            if (pointClientCoords.X > this.Width - scrollMargin)
            {
                this.GridControl.ScrollPosition = new Point(this.GridControl.ScrollPosition.X + this.GridControl.SmallScroll.Width, this.GridControl.ScrollPosition.Y);
            }
            if (pointClientCoords.Y < scrollMargin)
            {
                this.GridControl.ScrollPosition = new Point(this.GridControl.ScrollPosition.X, this.GridControl.ScrollPosition.Y - this.GridControl.SmallScroll.Height);
            }
            if (pointClientCoords.Y > this.Height - scrollMargin)
            {
                this.GridControl.ScrollPosition = new Point(this.GridControl.ScrollPosition.X, this.GridControl.ScrollPosition.Y + this.GridControl.SmallScroll.Height);
            }
        }

        protected override void OnGotFocus(EventArgs e) // Note the virtual keyword in the base class.
        {
            base.OnGotFocus(e);
            // Putting the above line first ensures that the built-in handling of the event is preserved.
            this.GridControl.Focus();
        }
    }
}
