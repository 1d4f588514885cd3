using System;
using System.Windows.Forms;

namespace TorvaZa.SolviTo.FTAManager.View
{
    /// <summary>
    /// A text cell whose value can also be chosen by browsing: a double click (or F4) calls
    /// BrowseHandler with the current text and puts the result in the cell.
    /// </summary>
    public class DataGridTextBrowseCell : DataGridViewTextBoxCell
    {
        private BrowseTextHandler browseHandler;

        public BrowseTextHandler BrowseHandler
        {
            get { return browseHandler; }
            set { browseHandler = value; }
        }

        public override object Clone()
        {
            DataGridTextBrowseCell cell = (DataGridTextBrowseCell)base.Clone();
            cell.browseHandler = this.browseHandler;
            return cell;
        }

        // The grid edits on enter, so a current cell is always covered by the editing text box:
        // F4 there browses too, while this cell owns it.
        public override void InitializeEditingControl(int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle)
        {
            base.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle);
            this.DataGridView.EditingControl.KeyDown += OnEditorKeyDown;
        }

        public override void DetachEditingControl()
        {
            this.DataGridView.EditingControl.KeyDown -= OnEditorKeyDown;
            base.DetachEditingControl();
        }

        private void OnEditorKeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F4)
            {
                Browse();
            }
        }

        protected override void OnDoubleClick(DataGridViewCellEventArgs e)
        {
            base.OnDoubleClick(e);
            Browse();
        }

        protected override void OnKeyDown(KeyEventArgs e, int rowIndex)
        {
            base.OnKeyDown(e, rowIndex);
            if (e.KeyCode == Keys.F4)
            {
                Browse();
            }
        }

        private void Browse()
        {
            if (browseHandler == null || this.ReadOnly || this.DataGridView == null)
            {
                return;
            }
            string text = this.Value as string;
            string result = browseHandler(text);
            if (result != text)
            {
                // Ending the edit commits the editing text box, so it takes the result first.
                if (this.DataGridView.EditingControl != null)
                {
                    this.DataGridView.EditingControl.Text = result;
                }
                this.DataGridView.EndEdit();
                this.Value = result;
                this.DataGridView.NotifyCurrentCellDirty(true);
            }
        }
    }
}
