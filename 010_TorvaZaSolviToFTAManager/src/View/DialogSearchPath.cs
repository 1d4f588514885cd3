using System;
using System.ComponentModel;
using System.Windows.Forms;
using TorvaZa.SolviTo.FTACommon;
using TorvaZa.SolviTo.FTACore;
using TorvaZa.SolviTo.FTAManager.Presenter;

namespace TorvaZa.SolviTo.FTAManager.View
{
    public partial class DialogSearchPath : Form
    {
        //---------------------------------------------------------------------
        // members
        private IUserActionHandler actionHandler;

        private PathList workingPath;

        //---------------------------------------------------------------------
        // public overrides

        public DialogSearchPath(IUserActionHandler actionHandler)
        {
            this.actionHandler = actionHandler;

            // Initialize our components
            this.InitializeComponent();

            // Set the label text for the ActivationFolder
            string labelText = string.Format( Strings.MergeToDefaultPrompt, actionHandler.LocalActivationFolder );
            this.labelMergeInset.Text = labelText;

            // Kick off an initial update
            this.UpdatePath(actionHandler.SearchPath);

            // Register for notifications
            NotificationCenter.AddObserver(new NotificationHandler(this.OnSearchPathDidChange), "SearchPathDidChange");

            // Validate all the rows initially
            foreach (DataGridViewRow gridRow in this.dataGridViewPaths.Rows)
            {
                // Rows loaded from the stored path get their error text and checkbox lock here.
                // Without this, IsFreeOfErrors would see no errors until the first edit.
                this.ValidateRow(gridRow);
            }
        }

        protected override void Dispose( bool disposing )
        {
            if ( disposing ) 
            {
                // The notification center would otherwise keep calling this dialog after it is
                // disposed.
                NotificationCenter.RemoveObserver(this);
            }

            if( disposing && ( components != null ) )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        private string BrowseForServer(string initialServer)
        {
            NetworkBrowser networkBrowser = new NetworkBrowser();
            string server = networkBrowser.ChooseServer(this);
            if (!string.IsNullOrEmpty(server))
            {
                return server;
            }
            // If the browse dialog is cancelled or returns nothing, the cell keeps its current
            // text.
            return initialServer;
        }

        //---------------------------------------------------------------------
        // public methods

        public void UpdateAtIndex(int index, PathElement item)
        {
            this.dataGridViewPaths.Rows[index].Cells["colPathSelected"].Value = item.Selected;
            this.dataGridViewPaths.Rows[index].Cells["colPathLocationAlias"].Value = item.Alias;
            this.dataGridViewPaths.Rows[index].Cells["colPathPath"].Value = item.Text;
            this.dataGridViewPaths.Rows[index].Cells["colPathServerStatus"].Value = item.ServerStatusString;
            this.dataGridViewPaths.Rows[index].Cells["colPathConnectionStatus"].Value = item.ConnectionStatusString;
            this.dataGridViewPaths.Rows[index].Tag = item;

            // If it's the default local path element, then use a special kind of cell for the checkbox.
            // It'll paint is ghosted and unable to be modified.
            if(item.IsLocalDefault)
            {
                DataGridViewAlwaysCheckedCell newCell = new DataGridViewAlwaysCheckedCell();
                // Replacing the cell swaps out the checkbox cell set up from the column. The local
                // default entry then always shows as selected and cannot be toggled.
                this.dataGridViewPaths.Rows[index].Cells["colPathSelected"] = newCell;
                this.DropReplacedCell(index, newCell);
                // A read-only Path cell also disables Delete, because UpdateStates reads this
                // flag.
                this.dataGridViewPaths.Rows[index].Cells["colPathPath"].ReadOnly = true;
                this.dataGridViewPaths.Rows[index].Cells["colPathLocationAlias"].ReadOnly = true;
            }
        }

        /// <summary>
        /// Mono's Cells[name] = cell inserts the new cell before the old one instead of replacing it:
        /// the old one goes, so the row keeps one cell per column, as on Windows.
        /// </summary>
        private void DropReplacedCell(int rowIndex, DataGridViewCell newCell)
        {
            if (this.dataGridViewPaths.Rows[rowIndex].Cells.Count > this.dataGridViewPaths.ColumnCount)
            {
                this.dataGridViewPaths.Rows[rowIndex].Cells.RemoveAt(newCell.ColumnIndex + 1);
            }
        }

        public void InsertAtIndex(int rowIndex, int columnIndex, PathElement item)
        {
            this.dataGridViewPaths.Rows.Insert(rowIndex, 1);

            // Use a DataGridTextBrowseCell for the 'Path' column so that we get the browse button
            DataGridTextBrowseCell newCell = new DataGridTextBrowseCell();
            newCell.BrowseHandler = new BrowseTextHandler(this.BrowseForServer);
            this.dataGridViewPaths.Rows[rowIndex].Cells["colPathPath"] = newCell;
            this.DropReplacedCell(rowIndex, newCell);

            this.UpdateAtIndex(rowIndex, item);
            // Moving the current cell fires CurrentCellChanged, which refreshes the button states
            // for the new row.
            this.dataGridViewPaths.CurrentCell = this.dataGridViewPaths.Rows[rowIndex].Cells[columnIndex];
        }

        private delegate void UpdatePathDelegate(PathList searchPath);

        private void UpdatePath(PathList searchPath)
        {
            // This method updates the client search path display.
            //
            if (this.InvokeRequired)
            {
                // Notifications can arrive off the UI thread, so the call is re-posted to the UI
                // thread and this pass returns at once. The grid is rebuilt later, not before this
                // method returns.
                this.BeginInvoke(new UpdatePathDelegate(this.UpdatePath), new object[] { searchPath });
                return;
            }

            this.workingPath = searchPath;

            this.dataGridViewPaths.SuspendLayout();

            // Wipe out the previous display.
            this.dataGridViewPaths.Rows.Clear();

            // Fill in the current display.
            int count = 0;
            // Rows are appended in list order, so row i matches element i from the start.
            foreach (PathElement element in this.workingPath)
            {
                this.InsertAtIndex(count, 0, element);
                count++;
            }

            // Move the current "cursor" to the first editable entry in the entry in the grid.
            if (this.dataGridViewPaths.Rows.Count > 0)
            {
                // The cursor starts on the Path column of row 0, and only when the list is not
                // empty.
                this.dataGridViewPaths.CurrentCell = this.dataGridViewPaths.Rows[0].Cells["colPathPath"];
            }

            this.dataGridViewPaths.ResumeLayout();
        }

        /// <summary>
        /// Handle a notification that somebody anywhere in the program has reported an externally announced change to the search path.
        /// The client path search list will update itself to reflect such changes.
        /// </summary>
        /// <param name="sender" type="object">object that generates the notification</param>
        /// <param name="e" type="NotificationEventArgs"></param>
        /// 
        private void OnSearchPathDidChange(object sender, NotificationEventArgs e)
        {
            try
            {
                PathList updatedPath = e["SearchPath"] as PathList;
                // Notifications without a PathList under "SearchPath" are ignored.
                if (updatedPath == null)
                {
                    return;
                }

                this.UpdatePath(updatedPath);
            }
            catch (Exception ex)
            {
                // Exceptions from the update are logged and swallowed, so the poster of the
                // notification is not affected.
                Tracer.TraceCritical("PageFindAvailable.OnSearchPathDidChange exception: ", ex.Message);
            }
        }

        private bool IsFreeOfErrors()
        {
            // November 27, 2006 FTSD125716 - no painstakingly-maintained list of validation errors
            // any more:
            foreach (DataGridViewRow gridRow in this.dataGridViewPaths.Rows)
            {
                // The row ErrorText set by ValidateRow is the only record of validation errors.
                // Any row with text blocks both Save buttons.
                if (!string.IsNullOrEmpty(gridRow.ErrorText))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Update buttons that might be enabled/disabled in response to a selection change.
        /// </summary>
        private void UpdateStates()
        {
            bool candidateFirst = false;
            bool candidateLast = false;

            DataGridViewRow currentRow = this.dataGridViewPaths.CurrentRow;

            if (null != currentRow && this.dataGridViewPaths.Rows.Count > 0)
            {
                candidateFirst = (currentRow.Index == 0);
                // Using >= makes a single-row grid count as both first and last, so Up and Down
                // are both disabled.
                candidateLast = (currentRow.Index >= (this.dataGridViewPaths.Rows.Count - 1));

                // 125701 if the candidate item is flagged as "read only" then it can't be deleted.
                this.buttonDelete.Enabled = !currentRow.Cells["colPathPath"].ReadOnly && Security.Allows.ModifyingSearchPath;
            }
            else
            {
                // 125701 there is no candidate item, so delete is unavailable
                this.buttonDelete.Enabled = false;
            }

            this.buttonUp.Enabled = !candidateFirst && Security.Allows.ModifyingSearchPath;
            this.buttonDown.Enabled = !candidateLast && Security.Allows.ModifyingSearchPath;
            this.buttonAdd.Enabled = Security.Allows.ModifyingSearchPath;


            // 125701 can't Save on validation errors.
            bool freeOfErrors = this.IsFreeOfErrors();
            this.buttonSave1.Enabled = freeOfErrors;
            this.buttonSave2.Enabled = freeOfErrors;

            // Provide for the case where we're just dealing with the "default" or local search list.
            bool localPathOnly = this.actionHandler.SearchPath.IsLocalPathJustDefault();

            // The merge panel and the lower Save/Cancel pair appear only when the path holds more
            // than the default local entry. Otherwise the upper pair is used. Exactly one pair is
            // visible at a time.
            this.panelMergeInset.Visible = !localPathOnly;

            this.buttonSave1.Visible = localPathOnly;
            this.buttonCancel1.Visible = localPathOnly;
            this.buttonSave2.Visible = !localPathOnly;
            this.buttonCancel2.Visible = !localPathOnly;
        }

        /// <summary>
        /// Add a default element to the end of the client search list.
        /// </summary>
        /// <param name="sender" type="object"></param>
        /// <param name="e" type="EventArgs"></param>
        /// 
        private void buttonAdd_Click(object sender, EventArgs e)
        {
            if (!Security.Allows.ModifyingSearchPath)
            {
                return;
            }

            PathElementServer element = new PathElementServer();
            element.Selected = false;
            this.workingPath.Add(element);

            int textColumn = this.dataGridViewPaths.Columns.IndexOf(this.dataGridViewPaths.Columns["colPathPath"]);

            // Add appends, so Count-1 is the new element's index. For example, 3 entries become 4
            // and the row is inserted at index 3, in step with the list.
            this.InsertAtIndex(this.workingPath.Count - 1, textColumn, element);

            // The new row is already current on the Path column, so editing starts straight in the
            // path text.
            this.dataGridViewPaths.BeginEdit(true);
        }

        /// <summary>
        /// Remove the selected element from the client search list.
        /// </summary>
        /// <param name="sender" type="object"></param>
        /// <param name="e" type="EventArgs"></param>
        /// 
        private void buttonDelete_Click(object sender, EventArgs e)
        {
            if (!Security.Allows.ModifyingSearchPath)
            {
                return;
            }

            // If the currently-selected entry is modified and saved, then the client search list gets the latest edits.  
            // If not, then it doesn't.
            DataGridViewRow gridRow = this.dataGridViewPaths.CurrentRow;
            if (gridRow == null)
            {
                return;
            }

            PathElement element = gridRow.Tag as PathElement;
            if (element == null)
            {
                return;
            }

            // Warn the user if this is about to remove an actual non-empty thing.
            if (!string.IsNullOrEmpty(element.Text))
            {
                string warning = string.Format(Strings.DeletePathElementWarning, element.Text);
                DialogResult dialogResult = MessageBox.Show(this,
                    warning,
                    Strings.DeletePathElementWarningCaption,
                    MessageBoxButtons.YesNo,
                    MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
                if (dialogResult != DialogResult.Yes)
                {
                    return;
                }
            }

            // The match is by reference. An equal but distinct PathElement does not count.
            int index = this.workingPath.FindIndex(delegate (PathElement other) { return (other == element); } );
            if (index < 0)
            {
                return;
            }

            // Now, remove it
            this.workingPath.RemoveAt(index);
            // Grid row i always shows workingPath element i. Every add, remove or move must change
            // both at the same index, or later index lookups hit the wrong row.
            this.dataGridViewPaths.Rows.RemoveAt(index);
        }

        private void buttonUp_Click(object sender, EventArgs e)
        {
            if (!Security.Allows.ModifyingSearchPath)
            {
                return;
            }

            PathElement element = this.GetSelectedClientPathElement();
            try 
            {
                if (element == null)
                {
                    return;
                }

                int index = this.workingPath.FindIndex( delegate(PathElement other) { return (other == element);} );
                // is the element in our collection at all?
                // is it already at the top of the collection?
                if ( index < 1 )
                {
                    return;
                }

                // shuffle it up
                this.workingPath.RemoveAt(index);
                // The row is removed and rebuilt rather than swapped. InsertAtIndex recreates the
                // browse cell and the Tag at the new position.
                this.dataGridViewPaths.Rows.RemoveAt(index);

                this.workingPath.Insert(index-1, element);
                this.InsertAtIndex(index-1, this.dataGridViewPaths.CurrentCell.ColumnIndex, element);

                // The rebuilt row has an empty ErrorText and a writable checkbox. Without
                // revalidating, an invalid entry would lose its error and Save would be enabled
                // again.
                this.ValidateRow(this.dataGridViewPaths.Rows[index - 1]);
            }
            finally
            {
                this.UpdateStates();
            }
        }

        private void buttonDown_Click(object sender, EventArgs e)
        {
            if (!Security.Allows.ModifyingSearchPath)
            {
                return;
            }

            PathElement element = this.GetSelectedClientPathElement();
            try
            {
                if (element == null)
                {
                    return;
                }

                int index = this.workingPath.FindIndex( delegate(PathElement other) { return (other == element); } );
                // is the element in our collection at all?
                // is it already at the bottom of the collection?
                if (index < 0)
                {
                    return;
                }

                // The last element has index Count-1. With 4 entries, index 3 cannot move down.
                if (index >= (this.workingPath.Count - 1))
                {
                    return;
                }

                // shuffle it down
                this.workingPath.RemoveAt(index);
                this.dataGridViewPaths.Rows.RemoveAt(index);

                this.workingPath.Insert(index+1, element);
                this.InsertAtIndex(index+1, this.dataGridViewPaths.CurrentCell.ColumnIndex, element);

                this.ValidateRow(this.dataGridViewPaths.Rows[index + 1]);
            }
            finally
            {
                this.UpdateStates();
            }
        }

        /// <summary>
        /// Invoked by code in this file in response to edits.  Updates the respective PathElement with the current data,
        /// and validates it.  Validation errors are not allowed beyond this step.
        /// </summary>
        /// <param name="rowIndex" type="int"></param>
        /// 
        private void CommitChanges(int rowIndex)
        {
            Tracer.TraceVerbose("Committing client search path changes");
            // Rows[rowIndex] throws for an index outside the grid rather than returning null.
            DataGridViewRow gridRow = this.dataGridViewPaths.Rows[rowIndex];
            if (gridRow == null)
            {
                return;
            }

            PathElement element = gridRow.Tag as PathElement;
            if (element == null)
            {
                return;
            }

            DataGridViewCellCollection cells = gridRow.Cells;
            if (cells == null)
            {
                return;
            }

            DataGridViewCheckBoxCell selectedCell = cells["colPathSelected"] as DataGridViewCheckBoxCell;
            if (selectedCell == null)
            {
                return;
            }

            // A checkbox value of null counts as unselected.
            element.Selected = selectedCell != null && selectedCell.Value != null && (bool)selectedCell.Value;
            // A non-string or empty cell value becomes null in the element.
            element.Alias = cells["colPathLocationAlias"].Value as string;
            element.Text = cells["colPathPath"].Value as string;

            this.UpdateStates();
        }

        /// <summary>
        /// Callback to update one entry of the client search path.
        /// </summary>
        /// <param name="sender" type="object"></param>
        /// <param name="e" type="DataGridViewCellEventArgs"></param>
        private void dataGridViewPaths_CellValidated(object sender, DataGridViewCellEventArgs e)
        {
            // Leaving a cell copies the row's values back into its element.
            this.CommitChanges(e.RowIndex);
        }

        private void ValidateRow( DataGridViewRow rowToValidate )
        {
            // November 27, 2006 FTSD125716 - can precisely identify which rows contain invalid entries using the built-in row error text feature
            // as well as explain exactly where the problem is.

            string pathText = rowToValidate.Cells["colPathPath"].Value as string;
            // Null cell text is validated as an empty string.
            if (pathText == null)
            {
                pathText = string.Empty;
            }

            PathElement pathElement = rowToValidate.Tag as PathElement;
            if (pathElement == null)
            {
                Tracer.TraceCritical( "DialogSearchPath.ValidateRow: row's Tag property must be of type PathElement" );
                return;
            }

            DataGridViewCheckBoxCell checkCell = rowToValidate.Cells["colPathSelected"] as DataGridViewCheckBoxCell;
            if (checkCell == null)
            {
                return;
            }

            PathElement.ValidationError error = pathElement.Validate(pathText);

            if (error == PathElement.ValidationError.None)
            {
                // Once the text validates, the checkbox becomes editable again.
                rowToValidate.ErrorText = string.Empty;
                checkCell.ReadOnly = false;
                return;
            }

            // error
            rowToValidate.ErrorText = this.ErrorTextForValidationError(error);

            // turn off the checkbox since saving isn't possible with validation errors, and 
            // path doesn't ever get validated until it's toggled
            checkCell.Value = false;
            checkCell.ReadOnly = true;
        }

        private string ErrorTextForValidationError(TorvaZa.SolviTo.FTACommon.PathElement.ValidationError error)
        {
            switch (error)
            {
                case TorvaZa.SolviTo.FTACommon.PathElement.ValidationError.None:
                    return Strings.PathValidationErrorNone;

                case TorvaZa.SolviTo.FTACommon.PathElement.ValidationError.NullError:
                    return Strings.PathValidationErrorNull;

                case TorvaZa.SolviTo.FTACommon.PathElement.ValidationError.IllegalCharacters:
                    return Strings.PathValidationIllegalCharacters;

                case TorvaZa.SolviTo.FTACommon.PathElement.ValidationError.IllegalPortNumber:
                    return Strings.PathValidationIllegalPortNumber;

                case TorvaZa.SolviTo.FTACommon.PathElement.ValidationError.OverallPathElementTooLong:
                    return Strings.PathValidationOverallPathTooLong;

                case TorvaZa.SolviTo.FTACommon.PathElement.ValidationError.OverallPathElementTooShort:
                    return Strings.PathValidationOverallPathTooShort;

                case TorvaZa.SolviTo.FTACommon.PathElement.ValidationError.PathElementTooLong:
                    return Strings.PathValidationPathElementTooLong;

                case TorvaZa.SolviTo.FTACommon.PathElement.ValidationError.PathElementTooShort:
                    return Strings.PathValidationPathElementTooShort;

                default:
                    break;
            }

            return Strings.PathValidationUnknown;
        }

        private void dataGridViewPaths_CurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            DataGridViewRow gridRow = this.dataGridViewPaths.CurrentRow;
            if (gridRow == null)
            {
                return;
            }

            // 20080505: FTAD#113391 - The checkbox should be validated *before* it may switch to a different line.  This is yet another
            // example of the need to apply incremental patches to releases, as the last common build between FT7.0 & FT7.x is CU 5. Although
            // poorly documented, the intended solution is to call ValidateRow here inside CurrentCellDirtyStateChanged, then call CommitEdit
            // which fires the CellValueChanged event (where we process Checkbox state changes), and update the model where necessary.

            this.ValidateRow(gridRow);

            // In this case, however, commit at once instead of waiting for the focus to change.  This event fires when the 
            // user changes the editor control in the grid; checking a checkbox, for example.
            this.dataGridViewPaths.CommitEdit(DataGridViewDataErrorContexts.Commit);
        }

        private void dataGridViewPaths_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            // A RowIndex of -1 refers to the header row, which has no element behind it.
            if (e.RowIndex >= 0)
            {
                this.CommitChanges(e.RowIndex);
            }
        }

        private void dataGridViewPaths_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
        }

        public PathElement GetSelectedClientPathElement()
        {
            DataGridViewRow gridRow = this.dataGridViewPaths.CurrentRow;
            if (gridRow == null)
            {
                return null;
            }

            return gridRow.Tag as PathElement;
        }

        private void dataGridViewPaths_CurrentCellChanged(object sender, EventArgs e)
        {
            this.UpdateStates();
        }

        private void buttonSave_Click(object sender, EventArgs e)
        {
            // See if they would need to restart the server..
            if (this.actionHandler.SearchPath.WouldRequireServerRestart(this.workingPath))
            {
                using (DialogRestartWarning restartDialog = new DialogRestartWarning())
                {
                    DialogResult restartDialogResult = restartDialog.ShowDialog(this);
                    if (DialogResult.Cancel == restartDialogResult)
                    {
                        // The Save buttons carry no DialogResult of their own. Resetting it to
                        // None keeps the dialog open so the user can go on editing after declining
                        // the restart.
                        this.DialogResult = DialogResult.None;
                        return;
                    }
                }
            }

            // Observation stops before the save is posted. Any SearchPathDidChange raised by
            // saving therefore cannot rebuild the grid while the dialog is closing.
            NotificationCenter.RemoveObserver(this);
            {
                NotificationEventArgs notification = new NotificationEventArgs();
                notification["SearchPath"] = this.workingPath;
                NotificationCenter.PostNotification(this, "SearchPathMightChange", notification);

                this.actionHandler.SaveSearchPath(this.workingPath);

                // 504850 - don't just close yourself; property set the DialogResult.  
                // User actions on the main window will be ignored if a dialog is open, so that the app
                // isn't left in an in-between state.
                this.DialogResult = DialogResult.OK;
            }
        }

        private void buttonCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }

        private void DialogSearchPath_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Check if the search path is dirty and prompt the user to abort

            // Only worry about this if they did not say save
            if (this.DialogResult != DialogResult.OK)
            {
                // Any result other than OK counts as an exit without saving, including the
                // title-bar close and Escape through CancelButton. The prompt appears only if the
                // working list differs from the handler's list. Answering No cancels the close.
                if (!this.actionHandler.SearchPath.IsEquivalent(this.workingPath))
                {
                    DialogResult result = MessageBox.Show(this,
                        Strings.PromptDiscardPathChanges,
                        Strings.Confirm,
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2);
                    if (result != DialogResult.Yes)
                    {
                        e.Cancel = true;
                    }
                }
            }
        }

        private void buttonMerge_Click(object sender, EventArgs e)
        {
            DialogResult result = MessageBox.Show(this,
                string.Format(Strings.UpdateServerPathConfirm, actionHandler.LocalActivationFolder),
                Strings.UpdateServerPathCaption,
                MessageBoxButtons.YesNo,
                MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2);

            if (DialogResult.Yes != result)
            {
                return;
            }

            // The merge happens only after an explicit Yes. The default button is No.
            this.actionHandler.OnMergeLocalPathsToDefault();

            MessageBox.Show(this, Strings.UpdateServerPathSuccess, Strings.UpdateServerPathCaption, MessageBoxButtons.OK, MessageBoxIcon.Information);
            return;
        }

        private void DialogSearchPath_Load(object sender, EventArgs e)
        {
            this.UpdateStates();
        }
    }
}
