/*
 * A drop-down-list combo box used as an in-place cell editor for the grid. It is initialized from
 * a typed key or from the cell's value, then shown and dropped down over the cell. When Tab,
 * Return or Escape is pressed, it hands control back to the owning grid. Value maps to the combo's
 * Text, and CellPosition records which cell is being edited. StopEditing reaches the grid through
 * the parent GridPanel, so it has no effect unless the editor is hosted in one.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using ComCtrlsNet;

namespace ComCtrlsNet.GridControlInternals
{
  #region ComboDropDownListEditor
  public class CellComboDropDownListEditor : ComboBoxEx, ICellEditor
  {
    /// <summary>
    /// Identifier from a new GUID set in the default constructor and returned by EditorID.
    /// </summary>
    protected string _id;

    static CellComboDropDownListEditor()
    {
    }

    /// <summary>
    /// Cell being edited; Position.Empty until the grid sets CellPosition.
    /// </summary>
    Position _cellPosition = Position.Empty;

    #region Construction/destruction

    // default constructor
    public CellComboDropDownListEditor()
    {
      this._id = Guid.NewGuid().ToString();
      // DropDownList style limits the text to one of the Items.
      this.DropDownStyle = ComboBoxStyle.DropDownList;
    }

    /// <summary>
    /// Copies the template cell's value through the Value setter.
    /// </summary>
    public CellComboDropDownListEditor(CellBase template)
    {
      this.Value = template.Value;
    }

    #endregion

    #region ICellEditor Members

    public virtual string EditorID
    {
      get
      {
        return _id;
      }
    }

    /// <summary>
    /// Selects the first string item that starts with the prefix, ignoring case; the prefix is the
    /// typed key when InitKeyChar is nonzero, else the initial value. Example: key 'b' with items
    /// "Apple" and "banana" selects index 1.
    /// </summary>
    public void Initialize(CellEditInitArgs e)
    {
      string compstr;
      if (e.InitKeyChar != 0)
      {
        compstr = e.InitKeyChar.ToString();
      }
      else
      {
        // A null initial value becomes an empty prefix, which matches the first string item.
        compstr = (string)e.InitValue ?? string.Empty;
      }
      foreach (object obj in Items)
      {
        if (obj is string)
        {
          string item = (string)obj;
          if (item.Length >= compstr.Length && item.ToUpper().StartsWith(compstr.ToUpper()))
          {
            this.SelectedIndex = Items.IndexOf(obj);
            break;
          }
        }
      }
      // If nothing matched and no item was already selected, the first item is chosen.
      if (this.SelectedIndex == -1 && Items.Count > 0)
      {
        this.SelectedIndex = 0;
      }
    }

    public Position CellPosition
    {
      get
      {
        return _cellPosition;
      }
      set
      {
        _cellPosition = value;
      }
    }

    /// <summary>
    /// The getter returns Text, so a non-string value set here comes back as its ToString text;
    /// null is stored as an empty string.
    /// </summary>
    public object Value
    {
      get
      {
        return this.Text;
      }
      set
      {
        if (value is string)
        {
          this.Text = (string)value;
        }
        else
        {
          this.Text = value == null ? string.Empty : value.ToString();
        }
      }
    }

    /// <summary>
    /// The key arguments are passed on so the grid can tell which key ended editing.
    /// </summary>
    public void StopEditing(KeyEventArgs e)
    {
      GridPanel panel = this.Parent as GridPanel;
      if (panel != null)
      {
        panel.GridControl.StopEdit(this, e);
      }
    }

    #endregion

    #region Overrides

    /// <summary>
    /// Tab, Return and Escape end editing; Handled stops further handling of the key.
    /// </summary>
    protected override void OnKeyDown(KeyEventArgs e)
    {
      base.OnKeyDown(e);

      switch (e.KeyCode)
      {
        case Keys.Tab:
        case Keys.Return:
        case Keys.Escape:
          this.StopEditing(e);
          e.Handled = true;
          break;
      }
    }

    /// <summary>
    /// Claiming Tab, Return and Shift+Tab as input keys keeps them from being used for dialog
    /// navigation, so they reach OnKeyDown.
    /// </summary>
    protected override bool IsInputKey(Keys keyData)
    {
      switch (keyData)
      {
        case Keys.Tab:
        case Keys.Return:
        case Keys.Shift | Keys.Tab:
          return true;
      }

      return base.IsInputKey(keyData);
    }

    /// <summary>
    /// Character codes 9, 13 and 27 are tab, carriage return and escape; marking them handled stops
    /// them from reaching the combo text.
    /// </summary>
    protected override void OnKeyPress(KeyPressEventArgs e)
    {
      base.OnKeyPress(e);

      switch ((int)e.KeyChar)
      {
        case 9:
        case 13:
        case 27:
          e.Handled = true;
          break;
      }
    }

    protected override void OnTextChanged(EventArgs e)
    {
      base.OnTextChanged(e);
    }

    #endregion

    #region IInputEditor Members

    /// <summary>
    /// Shows, focuses, then opens the list so the user can choose at once.
    /// </summary>
    public virtual void ShowEditor()
    {
      this.Show();
      this.FocusEditor();
      this.DroppedDown = true;
    }

    public virtual void HideEditor()
    {
      this.Hide();
    }

    public virtual bool FocusEditor()
    {
      return this.Focus();
    }

    public Point LocationEditor
    {
      get
      {
        return this.Location;
      }
      set
      {
        this.Location = value;
      }
    }

    public Size SizeEditor
    {
      get
      {
        return this.Size;
      }
      set
      {
        // Only a change in width is applied; a size that differs only in height is ignored.
        if (this.Size.Width != value.Width)
        {
          this.Size = value;
        }
      }
    }

    #endregion

  }
  #endregion
}
