/*
 * Provides a combo box that serves as an in-place grid cell editor. Its edited value is simply the
 * combo text. Initialize uses the key or value that started the edit to pick a matching item. Tab,
 * Shift+Tab and Return are claimed as input keys. Tab, Return and Escape end the edit through the
 * parent GridPanel's grid control and are kept out of the text.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
    public class CellComboEditor : ComboBoxEx, ICellEditor
    {
        #region Protected Variables

        /// <summary>
        /// Identifier returned by EditorID; only the parameterless constructor assigns it, from a
        /// new GUID.
        /// </summary>
        protected string _id;

        #endregion


        #region Constructors

        static CellComboEditor()
        {}

        public CellComboEditor()
        {
            _id = Guid.NewGuid().ToString();
            DropDownStyle = ComboBoxStyle.DropDown;
        }

        /// <summary>
        /// Copies the template cell's value into the text; this constructor does not run the
        /// parameterless one, so neither the identifier nor the drop-down style is set here.
        /// </summary>
        public CellComboEditor(CellBase template)
        {
            Value = template.Value;
        }

        #endregion
        

        #region Properties

        /// <summary>
        /// Cell being edited; stays Position.Empty until CellPosition is assigned.
        /// </summary>
        private Position _cellPosition = Position.Empty;

        public virtual string EditorID
        {
            get
            {
                return _id;
            }
        }
        
        #endregion
        

        #region Dynamic Class Functions

        /// <summary>
        /// Picks the first string item whose text starts with the typed key, or with the initial
        /// value, ignoring case. Non-string items are skipped, and a null InitValue with no key
        /// char matches the first string item.
        /// </summary>
        public void Initialize(CellEditInitArgs e)
        {
            string sText;
            if (e.InitKeyChar != '\0')
            {
                sText = e.InitKeyChar.ToString();
            }
            else
            {
                // InitValue must be a string or null; any other type makes this cast throw
                // InvalidCastException.
                sText = (string)e.InitValue ?? string.Empty;
            }
            bool bFound = false;
            foreach (Object o in this.Items)
            {
                if (o is string)
                {
                    string sItem = (string)o;
                    if (sItem.Length >= sText.Length)
                    {
                        if (sItem.ToUpper().StartsWith(sText.ToUpper()))
                        {
                            this.SelectedIndex = this.Items.IndexOf(o);
                            bFound = true;
                            break;
                        }
                    }
                }
            }
            // With no match, an existing selection is kept; otherwise the first item is chosen,
            // even a non-string item, and an empty list leaves nothing selected.
            if (this.SelectedIndex == -1)
            {
                if (this.Items.Count > 0)
                {
                    this.SelectedIndex = 0;
                }
            }
            // Example: typing 'a' with an item "Apple" selects that item, leaves its first
            // character unselected and highlights "pple", so the next keystroke replaces the
            // completed part.
            if (e.InitKeyChar != '\0')
            {
                if (bFound && this.Text.Length > 1)
                {
                    SelectionStart = 1;
                    SelectionLength = this.Text.Length - 1;
                }
            }
        }
        
        #endregion
        

        #region Implementation Of ICellEditorBehavior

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
        /// Reads back as the text, so a non-string value set here comes back as its ToString
        /// result.
        /// </summary>
        public object Value
        {
            get
            {
                return this.Text;
            }
            set
            {
                // A null value is shown as empty text.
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
        /// Does nothing unless the parent is a GridPanel; otherwise the grid control ends the edit
        /// with the triggering key.
        /// </summary>
        public void StopEditing(KeyEventArgs e)
        {
            GridPanel p = this.Parent as GridPanel;
            if (p != null)
                p.GridControl.StopEdit(this, e);
        }

        #endregion

        
        #region Overriden Functions

        /// <summary>
        /// Base handling runs first; Tab, Return or Escape then end the edit and are marked
        /// handled.
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);

            switch (e.KeyCode)
            {
                case Keys.Tab:
                case Keys.Return:
                case Keys.Escape:
                    StopEditing(e);
                    e.Handled = true;
                    break;
            }
        }

        /// <summary>
        /// Claiming Tab, Shift+Tab and Return as input keys lets them reach OnKeyDown instead of
        /// being consumed as dialog keys, such as for focus moves.
        /// </summary>
        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData)
            {
                case Keys.Tab:
                case Keys.Return:
                case Keys.Tab | Keys.Shift:
                    return true;
            }

            return base.IsInputKey(keyData);
        }

        /// <summary>
        /// Marks the Tab, Enter and Escape characters handled so they are not typed into the text.
        /// </summary>
        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);

            switch (e.KeyChar)
            {
                case (char)(int)Keys.Tab:
                case (char)(int)Keys.Enter:
                case (char)(int)Keys.Escape:
                    e.Handled = true;
                    break;
            }
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
        }

        #endregion

        #region ICellEditor Interface Member

        /// <summary>
        /// These members pass straight through to the control's own visibility, focus, location and
        /// size.
        /// </summary>
        public virtual void ShowEditor()
        {
            Show();
        }

        public virtual void HideEditor()
        {
            Hide();
        }

        public virtual bool FocusEditor()
        {
            return Focus();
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
                this.Size = value;
            }
        }

        #endregion
    }
}
