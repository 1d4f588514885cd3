using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using TorvaZa.SolviTo.FTAManager.Presenter;
using T = TorvaZa.SolviTo.FTACore.Tracer;
using TorvaZa.SolviTo.FTACore;

namespace TorvaZa.SolviTo.FTAManager.View
{
    public partial class PageEnterActivationInfo : PageBaseStepper
    {

        public PageEnterActivationInfo(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            InitializeComponent();

            NotificationCenter.AddObserver(OnActivationRowAppended, "GetActivationRowAppended");
            NotificationCenter.AddObserver(OnActivationRowsRemoved, "GetActivationRowsRemoved");
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // The page is unregistered from both notifications so row events are not delivered
                // to a disposed page.
                NotificationCenter.RemoveObserver(this);
            }
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// A localized title for this page.
        /// </summary>
        public override string PageNavigationTitle
        {
            get
            {
                return Strings.NavTitleGetNewActStep2;
            }
        }

        public override PageID GetPageID
        {
            get
            {
                return PageID.GetNewActivationStep2;
            }
        }

        // The data grid is updated whenever this page becomes active, so the Add button 
        // initiates a new row of blank activation information.  The purpose of the Add
        // button is to limit the blankness to this page, where blank origination is more
        // natural, at least on the first page visit.
        public override void PageDidBecomeActive()
        {
            // The grid is rebuilt from the handler's request list every time the page becomes
            // active. The list, not the grid, holds the data between visits.
            dataGridActivationInfo.Rows.Clear();

            ActRequestList requestList = actionHandler.OnGetActivationRequestList();

            foreach (ActRequest request in requestList)
            {
                int newRowIndex = dataGridActivationInfo.Rows.Add();
                DataGridViewRow newRow = dataGridActivationInfo.Rows[newRowIndex];

                // The browse cell must replace the default cell before any value is written. A
                // value set on the old cell would be lost when the cell is swapped.
                AddBrowseButtonToHostIDCell(newRowIndex);
                // The Tag ties the row to its ActRequest. Edits are copied back through it, and
                // removal finds rows by it.
                newRow.Tag = request;

                newRow.Cells["colSerialNumber"].Value = request.serial;
                newRow.Cells["colProductKey"].Value = request.productKey;
                newRow.Cells["colHostID"].Value = request.HostID != null ? request.HostID.Description : null;
            }

            // Ask for HostID refresh, because we now have PC cores.
            actionHandler.OnHostIDRefreshRequest();

            // Look for validation errors
            foreach (DataGridViewRow row in dataGridActivationInfo.Rows) {
                ValidateRow(row);
            }

            if(dataGridActivationInfo.Rows.Count < 1)
            {
                // Add a blank row, if we have to.
                actionHandler.OnAddActivationInfoRequest();
            }
        }

        /// <summary>
        /// Whether the Next button is enabled (complete with valid information)
        /// </summary>
        public override bool IsNextStepEnabled
        {
            get
            {
                // must have at least one row in the grid
                if (dataGridActivationInfo.Rows.Count < 1)
                {
                    return false;
                }

                bool everyRowValidates = true;
                foreach (DataGridViewRow row in dataGridActivationInfo.Rows)
                {
                    // The check reads ErrorText left by ValidateRow. A row that was never
                    // validated has empty ErrorText and counts as valid.
                    if (!string.IsNullOrEmpty(row.ErrorText))
                    {
                        everyRowValidates = false;
                        break;
                    }
                }

                return everyRowValidates;
            }
        }

        /// <summary>
        /// Called when user approves Next page navigation (user clicked button right-arrow).
        /// </summary>
        /// <returns>True to allow the user to proceed to the next page.  False to remain on this page.</returns>
        public override bool NavigateToNextPageApproved()
        {
            return actionHandler.OnQueryWebService();
        }

        private void buttonAdd_Click(object sender, EventArgs e)
        {
            actionHandler.OnAddActivationInfoRequest();
        }

        private void OnActivationRowAppended(object sender, NotificationEventArgs e)
        {
            // Finishing a pending edit first commits it through CellEndEdit into that row's
            // request before the grid changes.
            if (dataGridActivationInfo.CurrentRow != null)
            {
                dataGridActivationInfo.EndEdit();
            }

            foreach (DataGridViewRow row in dataGridActivationInfo.Rows)
            {
                row.Selected = false;
            }

            int newRowIndex = dataGridActivationInfo.Rows.Add();
            AddBrowseButtonToHostIDCell(newRowIndex);

            ActRequest newRequestAppended = e["ItemAdded"] as ActRequest;
            dataGridActivationInfo.Rows[newRowIndex].Tag = newRequestAppended;

            // Copy forward the HostID from the previous row
            if (newRowIndex > 0)
            {
                // Only the displayed host text is copied. The new request's HostID is resolved
                // from that text when the row is committed.
                dataGridActivationInfo.Rows[newRowIndex].Cells["colHostID"].Value = dataGridActivationInfo.Rows[newRowIndex - 1].Cells["colHostID"].Value;
            }

            dataGridActivationInfo.FirstDisplayedScrollingRowIndex = newRowIndex;
            dataGridActivationInfo.Rows[newRowIndex].Cells["colSerialNumber"].Selected = true;
            dataGridActivationInfo.Focus();

            // The new row is validated at once, so an empty row blocks Next until it is filled in.
            ValidateRow(dataGridActivationInfo.Rows[newRowIndex]);
        }

        /// <summary>
        /// Overrides standard text cell with BrowseTextCell that supports an ellipsis button that invokes a browse control.
        /// </summary>
        /// <param name="rowIndex"></param>
        private void AddBrowseButtonToHostIDCell(int rowIndex)
        {
            DataGridTextBrowseCell cell = new DataGridTextBrowseCell();
            cell.BrowseHandler = new BrowseTextHandler(BrowseForHostID);
            dataGridActivationInfo.Rows[rowIndex].Cells["colHostID"] = cell;
        }

        /// <summary>
        /// Callback method to handle clicking the ellipsis button, and implements HostID modal dialog launch and result handling
        /// </summary>
        /// <param name="originalText">HostID text in current cell.</param>
        /// <returns>Subsequent HostID text to display in current cell.  If modal browse is cancelled, returns original text.</returns>
        private string BrowseForHostID(string originalText)
        {
            DataGridViewRow theRow = dataGridActivationInfo.CurrentRow;

            if (theRow == null) return originalText;

            string hostIDText = null;
            ActRequest request = theRow.Tag as ActRequest;

            object cellValue = theRow.Cells["colHostID"].Value;
            if (cellValue != null)
            {
                hostIDText = cellValue.ToString();
            }

            using (DialogSelectHostID dialog = new DialogSelectHostID(actionHandler, hostIDText))
            {
                // Only Cancel keeps the original text. Any other result applies the dialog's
                // selection to the request.
                DialogResult dlgResult = dialog.ShowDialog(this);
                if (dlgResult == DialogResult.Cancel)
                {
                    return originalText;
                }

                request.HostID = dialog.SelectedHostID;
            }

            // The returned description becomes the cell's text, and HostIDFromRow later matches it
            // back to this HostID.
            return request.HostID.Description;
        }

        private void buttonDelete_Click(object sender, EventArgs e)
        {
            ActRequestList removedRequests = new ActRequestList();

            List<DataGridViewRow> selectedRows = new List<DataGridViewRow>();

            // In full-page view by default, rows are selected.
            // In client and other modes, cells may be selected.
            if (dataGridActivationInfo.SelectedRows.Count > 0)
            {
                foreach (DataGridViewRow row in dataGridActivationInfo.SelectedRows)
                {
                    selectedRows.Add(row);
                }
            }
            else if (dataGridActivationInfo.SelectedCells.Count > 0)
            {
                // In cell-selection mode only the row of the first selected cell is removed, even
                // if cells in several rows are selected.
                int selectedRowIndex = dataGridActivationInfo.SelectedCells[0].RowIndex;
                selectedRows.Add(dataGridActivationInfo.Rows[selectedRowIndex]);
            }

            // Is anybody in the selection populated with product information?
            int slnCount = 0;
            foreach (DataGridViewRow row in selectedRows)
            {
                // Confirmation is asked only when at least one selected row has a serial or
                // product key. Rows with neither are removed without asking. The count shown in
                // the prompt is all selected rows.
                if (!string.IsNullOrEmpty(row.Cells["colSerialNumber"].Value as string) || !string.IsNullOrEmpty(row.Cells["colProductKey"].Value as string))
                {
                    slnCount++;
                }
            }
            if (slnCount > 0)
            {
                string confirmString = string.Format(Strings.GetActivationDeleteConfirm, selectedRows.Count);
                DialogResult dlgResult = MessageBox.Show(this, confirmString, Strings.GetActivationDeleteConfirmCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
                if (dlgResult != DialogResult.Yes) return;
            }

            // Now go delete all of them
            foreach (DataGridViewRow row in selectedRows)
            {
                ActRequest request = row.Tag as ActRequest;

                // Rows without an ActRequest tag are not sent for removal, so they stay in the
                // grid.
                if (request != null)
                {
                    removedRequests.Add(request);
                }
            }

            // Ask for rows to be removed.  This function will post a notification to do so,
            // which will eventually call OnActivationRowsRemoved.
            actionHandler.OnRemoveActivationInfoRequest(removedRequests);
        }

        private DataGridViewRow FindRowWithActRequest(ActRequest actRequest)
        {
            foreach (DataGridViewRow row in dataGridActivationInfo.Rows)
            {
                ActRequest request = row.Tag as ActRequest;
                // This is reference equality, so only the exact request object placed in the Tag
                // matches.
                if (request != null && request == actRequest)
                {
                    return row;
                }
            }
            return null;
        }

        private void OnActivationRowsRemoved(object sender, NotificationEventArgs e)
        {
            ActRequestList requests = e["ItemsRemoved"] as ActRequestList;
            // A notification without an ItemsRemoved list is ignored.
            if(requests == null) return; 

            foreach (ActRequest request in requests)
            {
                DataGridViewRow row = FindRowWithActRequest(request);
                if (row != null)
                {
                    dataGridActivationInfo.Rows.Remove(row);
                }
            }
            // The row count changed, so the Next button state must be re-evaluated even though no
            // row was validated.
            NotificationCenter.PostNotification(this, "NextStepEnableUpdated");               
        }

        // this event provides the opportunity to do anything at all to a combobox.  type ahead, etc.
        private void dataGridActivationInfo_EditingControlShowing(object sender, System.Windows.Forms.DataGridViewEditingControlShowingEventArgs e)
        {
            ComboBox comboBox = e.Control as ComboBox;

            if (comboBox == null) return;

            comboBox.DropDownStyle = ComboBoxStyle.DropDown;
            comboBox.TextChanged -= new EventHandler(comboBox_TextChanged);
            comboBox.TextChanged += new EventHandler(comboBox_TextChanged);
        }

        private void comboBox_TextChanged(object sender, EventArgs e)
        {
            ComboBox comboBox = sender as ComboBox;
            if (comboBox == null) return;

            // Typed text is pushed into the cell on every change so validation sees it before the
            // edit ends.
            dataGridActivationInfo.CurrentCell.Value = comboBox.Text;
            ValidateRow(dataGridActivationInfo.CurrentRow);
        }

        private void dataGridActivationInfo_SelectionChanged(object sender, EventArgs e)
        {
            // Remove is enabled by either rows or cells being selected, matching the two cases
            // buttonDelete_Click handles.
            buttonRemove.Enabled = dataGridActivationInfo.SelectedRows.Count > 0 || dataGridActivationInfo.SelectedCells.Count > 0;

        }

        private void dataGridActivationInfo_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            DataGridViewRow row = dataGridActivationInfo.Rows[e.RowIndex];
            ActRequest request = row.Tag as ActRequest;

            if (request == null) return;

            // Values are cleaned here as well as in validation, so the request stores the
            // upper-cased, dash-normalized forms.
            request.serial = SerialNumberFromRow(row);
            request.productKey = ProductKeyFromRow(row);
            request.HostID = HostIDFromRow(row);

            T.TraceVerbose("Committed query row s/n {0}, product key {1}, host ID {2}", request.serial, request.productKey, request.hostid);
        }

        /// <summary>
        /// Returns true when all of theString's characters are found in charSet.
        /// </summary>
        /// <param name="theString"></param>
        /// <returns></returns>
        private bool IsStringComposedOnlyOfChars(string theString, string charSet)
        {
            // An empty string returns true. The callers check for empty input before calling this.
            foreach(char charToCheck in theString)
            {
                if(charSet.IndexOf(charToCheck) == -1)
                    return false;
            }
            return true;
        }

        private string CleanSerialNumber(string sn)
        {
            return sn.Trim().ToUpper();
        }

        private string CleanProductKey(string pk)
        {
            // Dashes are removed and one dash is put back after the fifth character. For example,
            // " 23467-89abc " becomes "2346789ABC" and then "23467-89ABC", which is 11 characters.
            // Keys of five characters or fewer get no dash.
            string cleaned = pk.Trim().ToUpper().Replace("-", "");
            if (cleaned.Length > 5)
            {
                cleaned = cleaned.Insert(5, "-");
            }

            return cleaned;
        }

        private string SerialNumberFromRow(DataGridViewRow row)
        {
            object snCell = row.Cells["colSerialNumber"].Value;
            string sn = snCell != null ? snCell.ToString() : string.Empty;
            return CleanSerialNumber(sn);
        }

        private string ProductKeyFromRow(DataGridViewRow row)
        {
            object pkCell = row.Cells["colProductKey"].Value;
            string pk = pkCell != null ? pkCell.ToString() : string.Empty;
            return CleanProductKey(pk);
        }

        private HostIDInfo HostIDFromRow(DataGridViewRow row)
        {
            object hostCell = row.Cells["colHostID"].Value;
            string hostText = hostCell != null ? hostCell.ToString() : null;

            // Empty or missing host text yields null, which ValidateRow reports as the host ID
            // error.
            if (string.IsNullOrEmpty(hostText)) { return null; }

            ActRequest request = row.Tag as ActRequest;
            // If the text still matches the HostID already on the request, that object is reused
            // so its details are kept. Otherwise the text is looked up. If the lookup finds
            // nothing, a HostIDInfo of type Unknown is built, so any non-empty typed text passes
            // the host ID check.
            if (request != null && request.HostID != null && request.HostID.IsDuplicateOf(hostText))
            {
                return request.HostID;
            }

            HostIDInfo found = actionHandler.HostIDInfoForText(hostText);
            if (found != null)
            {
                return found;
            }

            return new HostIDInfo(hostText, string.Empty, HostIDType.Unknown, false);
        }

        private void ValidateRow(DataGridViewRow rowToValidate)
        {
            string serial = SerialNumberFromRow(rowToValidate);
            string productKey = ProductKeyFromRow(rowToValidate);
            HostIDInfo hostID = HostIDFromRow(rowToValidate);

            // Only the first failing check sets ErrorText, so a row shows one message at a time,
            // in this order: serial, product key, host ID. An empty string here means the row is
            // valid, and IsNextStepEnabled relies on that.
            if (string.IsNullOrEmpty(serial))
            {
                rowToValidate.ErrorText = Strings.ValidateRowSerialNumberMissing;
            }
            else if (serial.Length != 10)
            {
                rowToValidate.ErrorText = Strings.ValidateRowSerialNumberBadLength;
            }
            else if (!IsStringComposedOnlyOfChars(serial, "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"))
            {
                rowToValidate.ErrorText = Strings.ValidateRowSerialNumberBadChars;
            }
            else if (string.IsNullOrEmpty(productKey))
            {
                rowToValidate.ErrorText = Strings.ValidateRowProductKeyMissing;
            }
            else if (productKey.Length != 11)
            {
                rowToValidate.ErrorText = Strings.ValidateRowProductKeyBadLength;
            }
            else if (!IsStringComposedOnlyOfChars(productKey, "-2346789ABCDEFGHJKLMNPQRTUVWXYZ"))
            {
                rowToValidate.ErrorText = Strings.ValidateRowProductKeyBadChars;
            }
            else if (hostID == null)
            {
                rowToValidate.ErrorText = Strings.ValidateRowHostID;
            }
            else
            {
                rowToValidate.ErrorText = string.Empty;
            }

            // This posts on every validation, not only when the result changes, so the Next button
            // is always re-queried after any edit.
            NotificationCenter.PostNotification(this, "NextStepEnableUpdated");               
        }

        private void dataGridActivationInfo_CurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            DataGridViewRow row = dataGridActivationInfo.CurrentRow;
            if (row == null) return;

            dataGridActivationInfo.CommitEdit(DataGridViewDataErrorContexts.Commit);

            ValidateRow(row);
        }

        private void dataGridActivationInfo_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            // By default, if a combo box is in allow-type-ahead mode, you must watch out for errors of this kind.
            // This presumably sets the value into a state that won't commit.  this is ok--the TextChanged handler
            // will handle our validation.
        }
    }
}
