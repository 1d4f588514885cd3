/*
 * Makes a grid cell enter edit mode on a single mouse click, passing the cell's text and the click
 * point within the cell to the shared editing entry point. Every other mouse and current-cell
 * event is handed straight to the base behavior.
 */
namespace ComCtrlsNet.GridControlInternals
{
    public class CellBehaviorClickEdit : CellBaseBehavior
    {
        public CellBehaviorClickEdit(ICell cell) : base(cell)
        { }

        /// <summary>
        /// Used by Clone to bind a copy of this behavior to another cell.
        /// </summary>
        public CellBehaviorClickEdit(CellBehaviorClickEdit template, ICell cell) : base(template, cell)
        { }

        public override ICellBehavior Clone(ICell cell)
        {
            return new CellBehaviorClickEdit(this, cell);
        }

        public override void OnMouseMove(GridPanel senderControl, MouseEventArgsCell e)
        {
            base.OnMouseMove(senderControl, e);
        }

        public override void OnMouseDown(GridPanel senderControl, MouseEventArgsCell e)
        {
            base.OnMouseDown(senderControl, e);
        }

        public override void OnMouseUp(GridPanel senderControl, MouseEventArgsCell e)
        {
            base.OnMouseUp(senderControl, e);
        }

        public override void OnMouseClick(GridPanel senderControl, MouseEventArgsCell e)
        {
            base.OnMouseClick(senderControl, e);
            // Base click handling runs before editing starts. The int casts truncate the
            // cell-relative coordinates toward zero, so 12.7 becomes 12.
            OnStartEditing(senderControl, new CellEditInitArgs(CellText, new System.Drawing.Point((int)e.CellX, (int)e.CellY), '\0'));
        }

        public override void OnMouseDoubleClick(GridPanel senderControl, MouseEventArgsCell e)
        {
            base.OnMouseDoubleClick(senderControl, e);
        }

        public override void OnSetCurrentCell(bool setCurrent, System.ComponentModel.CancelEventArgs e)
        {
            base.OnSetCurrentCell(setCurrent, e);
        }
    }
}
