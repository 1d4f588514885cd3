using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
  /// <summary>
  /// Defines a cell, where the cell behavior is equal to a checkbox.
  /// </summary>
  public class CellCheckBoxBehavior : CellBaseBehavior
  {
    /// <summary>
    /// Set only by a press inside the checkbox rectangle.
    /// </summary>
    private bool _mouseDownOverCheckBox;

    #region Constructors

    /// <summary>
    /// Default constructor.
    /// </summary>
    /// <param name="cell"></param>
    public CellCheckBoxBehavior(ICell cell)
      : base(cell)
    {
    }

    /// <summary>
    /// Copy constructor.
    /// </summary>
    /// <param name="template"></param>
    /// <param name="cell"></param>
    public CellCheckBoxBehavior(CellCheckBoxBehavior template, ICell cell)
      : base(template, cell)
    {
    }

    /// <summary>
    /// Clone this behavior to the cell.
    /// </summary>
    /// <param name="cell"></param>
    public override ICellBehavior Clone(ICell cell)
    {
      return new CellCheckBoxBehavior(this, cell);
    }
    #endregion

    #region Events

    /// <summary>
    /// Occurs when cell editing starts.
    /// </summary>
    public override void OnStartEditing(GridPanel ownerControl, CellEditInitArgs e)
    {
    }

    /// <summary>
    /// Occurs when cell editing stops.
    /// </summary>
    public override void OnStopEditing(ICellEditor cellEditor, CellEditStopArgs e)
    {
    }

    /// <summary>
    /// Occurs when clipboard read this cell.
    /// </summary>
    public override object GetClipboardData(System.Type destinationType)
    {
      // Only text is offered to the clipboard.
      if (destinationType == typeof (string))
        return _cell.Value.ToString();
      else return null;
    }

    /// <summary>
    /// Occurs when mouse button was pressed.
    /// </summary>
    public override void OnMouseDown(GridPanel senderControl, MouseEventArgsCell e)
    {
      base.OnMouseDown(senderControl, e);

      if (_cell != null && _cell.CellDraw is CellCheckBoxDraw)
      {
        if (((CellCheckBoxDraw) _cell.CellDraw).CheckBoxRect.Contains((int) e.CellX, (int) e.CellY))
          _mouseDownOverCheckBox = true;
      }
    }

    /// <summary>
    /// Occurs when mouse button was released.
    /// </summary>
    public override void OnMouseUp(GridPanel senderControl, MouseEventArgsCell e)
    {
      base.OnMouseUp(senderControl, e);

      if (_cell != null && _cell.CellDraw is CellCheckBoxDraw && _mouseDownOverCheckBox && !_cell.ReadOnly)
      {
        // Toggles only when both the press and the release land inside the box; dragging out
        // before release cancels.
        if (((CellCheckBoxDraw) _cell.CellDraw).CheckBoxRect.Contains((int) e.CellX, (int) e.CellY))
          _cell.Value = !(bool) _cell.Value;
      }

      // Always cleared after a release, so a later release over the box without a fresh press
      // there never toggles.
      _mouseDownOverCheckBox = false;
    }

    /// <summary>
    /// Occurs when key was pressed.
    /// </summary>
    public override void OnKeyDown(GridPanel senderControl, KeyEventArgs e)
    {
      if (e.KeyCode == Keys.Space && _cell != null && !_cell.ReadOnly)
        _cell.Value = !(bool) _cell.Value;

      base.OnKeyDown(senderControl, e);
    }

    /// <summary>
    /// Occurs when key was pressed.
    /// </summary>
    public override void OnKeyPress(GridPanel senderControl, KeyPressEventArgs e)
    {
      if (e.KeyChar == ' ')
      {
        // Space is already toggled in OnKeyDown; marking it handled keeps base key-press handling
        // from also receiving the space.
        e.Handled = true;
        return;
      }

      base.OnKeyPress(senderControl, e);
    }

    /// <summary>
    /// Occurs when value will be changed.
    /// </summary>
    public override bool VerifyNewValue(VerifyValueArgs e)
    {
      try
      {
        // Accepts "True" or "False" in any letter case. A non-string value fails the cast and gets
        // the message too.
        System.Convert.ToBoolean((string) e.NewValue);
      }
      catch
      {
        e.ErrMessage = string.Format("Can't convert \"{0}\" to boolean value", e.NewValue.ToString());
      }

      // An empty message counts as valid, but one already set before this call also fails
      // verification.
      return e.ErrMessage == null || e.ErrMessage == "";
    }
    #endregion
  }
}
