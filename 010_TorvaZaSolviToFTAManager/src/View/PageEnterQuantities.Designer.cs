#region Using directives

using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using TorvaZa.SolviTo.FTAManager.Presenter;
using TorvaZa.SolviTo.FTACore;

#endregion

namespace TorvaZa.SolviTo.FTAManager.View {
    public class PageEnterQuantities : PageBaseStepper {

        private System.ComponentModel.IContainer components = null;
        private TableLayoutPanel tableLayoutPanelOuter;
        private Label label1;
        private CustomDataGrid dataGridActivationRequests;
        private DataGridViewTextBoxColumn colQtyToDownload;
        private DataGridViewTextBoxColumn colAvailable;
        private DataGridViewTextBoxColumn colProduct;
        private DataGridViewTextBoxColumn colSerialNumber;
        private DataGridViewTextBoxColumn colProductKey;
        private DataGridViewTextBoxColumn colType;
        private DataGridViewTextBoxColumn colHostID;
        private DataGridViewTextBoxColumn colBlank;

        public PageEnterQuantities( PageBase parentPage, IUserActionHandler actionHandler ) :
            base( parentPage, actionHandler ) {
            InitializeComponent();
        }

        #region PageBaseStepper Implementation

        public override string PageNavigationTitle {
            get { return Strings.NavTitleGetNewActStep3; }
        }

        public override PageID GetPageID {
            get {
                return PageID.GetNewActivationStep3;
            }
        }

        public override void PageDidBecomeActive() {
            dataGridActivationRequests.Rows.Clear();

            ActRequestList actRequestList = actionHandler.OnGetActivationRequestList();
            foreach (ActRequest request in actRequestList) {
                int newRowIndex = dataGridActivationRequests.Rows.Add();
                DataGridViewRow newRow = dataGridActivationRequests.Rows[newRowIndex];
                newRow.Tag = request;

                if (request.success != eActReqSuccess.ActReqSuccess) {
                    newRow.Cells["colQtyToDownload"].Value = "0";
                    newRow.Cells["colQtyToDownload"].ReadOnly = true;
                    newRow.ErrorText = request.queryErrorMessage;

                    CustomDataGrid.SetRowState( newRow, CustomDataGrid.RowState.Deemphasized );

                    request.numberRequest = 0;
                    request.type = eLicenseType.eLicenseType_Unknown;
                }
                else if (request.numberAvail <= 0) {
                    newRow.Cells["colQtyToDownload"].Value = "0";
                    newRow.Cells["colQtyToDownload"].ReadOnly = true;
                    newRow.ErrorText = Strings.QuerySaysNoActivationsRemaining;

                    CustomDataGrid.SetRowState( newRow, CustomDataGrid.RowState.Deemphasized );

                    request.numberRequest = 0;
                }
                else {
                    newRow.Cells["colQtyToDownload"].Value = "1";
                    newRow.Cells["colQtyToDownload"].ReadOnly = (eLicenseType.eLicenseType_Counted == request.type);
                    request.numberRequest = 1;
                }

                newRow.Cells["colAvailable"].Value = request.numberAvail.ToString();
                newRow.Cells["colProduct"].Value = request.productDesc;
                newRow.Cells["colSerialNumber"].Value = request.serial;
                newRow.Cells["colProductKey"].Value = request.productKey;
                newRow.Cells["colType"].Value = request.TypeAsLocalizedString;
                newRow.Cells["colHostID"].Value = request.hostid;

                if (string.IsNullOrEmpty( newRow.ErrorText )) {
                    ValidateRow( newRow );
                }

            }
        }

        public override bool IsNextStepEnabled {
            get {
                // We are enabled when all non-deemphasized rows are valid (empty error strings).
                // and there are 1 or more such rows.

                List<DataGridViewRow> enabledRows = new List<DataGridViewRow>();
                foreach (DataGridViewRow row in dataGridActivationRequests.Rows) {
                    // Exclude deemphasized rows from our check
                    if (CustomDataGrid.RowState.Deemphasized != CustomDataGrid.GetRowState( row )) {
                        enabledRows.Add( row );
                    }
                }

                if (enabledRows.Count < 1) {
                    return false;
                }

                // when all enabled rows are valid, we're good to go
                bool check = true;
                foreach (DataGridViewRow row in enabledRows) {
                    if (!string.IsNullOrEmpty( row.ErrorText )) {
                        check = false;
                        break;
                    }
                }
                return check;
            }
        }

        public override bool NavigateToNextPageApproved() {
            return actionHandler.OnRequestActivationsFromWebService();
        }

        #endregion

        private void ValidateRow( DataGridViewRow rowToValidate ) {
            // Start with an empty error text. If after our checking the error text is still empty,
            // then the Download button will be enabled. 
            rowToValidate.ErrorText = string.Empty;

            // Fetch the info from the row itself
            ActRequest requestInfo = rowToValidate.Tag as ActRequest;
            if (requestInfo == null) {
                Tracer.TraceCritical( "PageEnterQuantities.ValidateRow: row should've had an ActRequest in its Tag property, but didn't" );
                return;
            }

            int quantity = -1;      // We'll parse this out of colQtyToDownload.Value

            // Is the quantity string well formed? Is it a positive integer?
            object objQty = rowToValidate.Cells["colQtyToDownload"].Value;
            string strQty = (null == objQty) ? string.Empty : objQty.ToString().Trim();

            if (string.IsNullOrEmpty( strQty )) {
                rowToValidate.ErrorText = Strings.QuantityToDownloadMissing;
            }
            else {
                try {
                    quantity = int.Parse( strQty );
                }
                catch {
                    rowToValidate.ErrorText = Strings.BadIntegerFormatForQty;
                }
            }

            if (string.IsNullOrEmpty( rowToValidate.ErrorText )) {
                if (quantity < 0) {
                    // Now we know it's a number. Is it in range?
                    rowToValidate.ErrorText = Strings.NegativeQtyDisallowed;
                }
                else if (quantity > requestInfo.numberAvail) {
                    rowToValidate.ErrorText = string.Format( Strings.RequestedTooManyActivations, quantity.ToString(), requestInfo.numberAvail.ToString() );
                }
            }

            // Signal to anyone who cares that this data change may wish to change the value of IsNextStepEnabled.
            NotificationCenter.PostNotification( this, "NextStepEnableUpdated" );
        }

        private void dataGridActivationRequests_CurrentCellDirtyStateChanged( object sender, EventArgs e ) {
            DataGridViewRow rowToValidate = dataGridActivationRequests.CurrentRow;
            if (null == rowToValidate) {
                return;
            }

            ValidateRow( rowToValidate );

            // Inform the DataGridView that we've validated the change and just want to save it off.
            dataGridActivationRequests.CommitEdit( System.Windows.Forms.DataGridViewDataErrorContexts.Commit );
        }


        private void dataGridActivationRequests_DataError( object sender, DataGridViewDataErrorEventArgs e ) {
            // no-op is to disable default exception dialog, which doesn't provide much as to what happened
            // and just defers to (what I presume to be) a localization table.
        }

        private void dataGridActivationRequests_CellEndEdit( object sender, DataGridViewCellEventArgs e ) {
            DataGridViewRow row = dataGridActivationRequests.Rows[e.RowIndex];
            ActRequest requestInfo = row.Tag as ActRequest;

            if (null == requestInfo) {
                return;
            }

            try {
                string strQty = row.Cells["colQtyToDownload"].Value.ToString().Trim();
                requestInfo.numberRequest = int.Parse( strQty );
            }
            catch {
                Tracer.TraceCritical( "PageEnterQuantities.dataGridActivationInfo_CellEndEdit: qty passed validation, but didn't parse on end edit" );
                requestInfo.numberRequest = 0;
            }
        }

        #region Designer Code

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing ) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( PageEnterQuantities ) );
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            this.tableLayoutPanelOuter = new System.Windows.Forms.TableLayoutPanel();
            this.label1 = new System.Windows.Forms.Label();
            this.dataGridActivationRequests = new TorvaZa.SolviTo.FTAManager.View.CustomDataGrid();
            this.colQtyToDownload = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colAvailable = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colProduct = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colSerialNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colProductKey = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colHostID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colBlank = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tableLayoutPanelOuter.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridActivationRequests)).BeginInit();
            this.SuspendLayout();
            resources.ApplyResources( this.tableLayoutPanelOuter, "tableLayoutPanelOuter" );
            this.tableLayoutPanelOuter.Controls.Add( this.label1, 0, 0 );
            this.tableLayoutPanelOuter.Controls.Add( this.dataGridActivationRequests, 0, 1 );
            this.tableLayoutPanelOuter.Name = "tableLayoutPanelOuter";
            resources.ApplyResources( this.label1, "label1" );
            this.label1.Name = "label1";
            this.dataGridActivationRequests.Columns.AddRange( new System.Windows.Forms.DataGridViewColumn[] {
            this.colQtyToDownload,
            this.colAvailable,
            this.colProduct,
            this.colSerialNumber,
            this.colProductKey,
            this.colType,
            this.colHostID,
            this.colBlank} );
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle1.Font = new System.Drawing.Font( "Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)) );
            dataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridActivationRequests.DefaultCellStyle = dataGridViewCellStyle1;
            resources.ApplyResources( this.dataGridActivationRequests, "dataGridActivationRequests" );
            this.dataGridActivationRequests.Name = "dataGridActivationRequests";
            this.dataGridActivationRequests.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler( this.dataGridActivationRequests_CellEndEdit );
            this.dataGridActivationRequests.CurrentCellDirtyStateChanged += new System.EventHandler( this.dataGridActivationRequests_CurrentCellDirtyStateChanged );
            this.dataGridActivationRequests.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler( this.dataGridActivationRequests_DataError );
            // 
            // colQtyToDownload
            // 
            this.colQtyToDownload.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources( this.colQtyToDownload, "colQtyToDownload" );
            this.colQtyToDownload.MaxInputLength = 5;
            this.colQtyToDownload.Name = "colQtyToDownload";
            // 
            // colAvailable
            // 
            this.colAvailable.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources( this.colAvailable, "colAvailable" );
            this.colAvailable.Name = "colAvailable";
            this.colAvailable.ReadOnly = true;
            // 
            // colProduct
            // 
            this.colProduct.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources( this.colProduct, "colProduct" );
            this.colProduct.Name = "colProduct";
            this.colProduct.ReadOnly = true;
            // 
            // colSerialNumber
            // 
            this.colSerialNumber.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources( this.colSerialNumber, "colSerialNumber" );
            this.colSerialNumber.Name = "colSerialNumber";
            this.colSerialNumber.ReadOnly = true;
            // 
            // colProductKey
            // 
            this.colProductKey.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources( this.colProductKey, "colProductKey" );
            this.colProductKey.Name = "colProductKey";
            this.colProductKey.ReadOnly = true;
            // 
            // colType
            // 
            this.colType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources( this.colType, "colType" );
            this.colType.Name = "colType";
            this.colType.ReadOnly = true;
            // 
            // colHostID
            // 
            this.colHostID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources( this.colHostID, "colHostID" );
            this.colHostID.Name = "colHostID";
            this.colHostID.ReadOnly = true;
            // 
            // colBlank
            // 
            this.colBlank.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources( this.colBlank, "colBlank" );
            this.colBlank.Name = "colBlank";
            this.colBlank.ReadOnly = true;
            // 
            // PageEnterQuanitities
            // 
            resources.ApplyResources( this, "$this" );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add( this.tableLayoutPanelOuter );
            this.Name = "PageEnterQuanitities";
            this.tableLayoutPanelOuter.ResumeLayout( false );
            this.tableLayoutPanelOuter.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridActivationRequests)).EndInit();
            this.ResumeLayout( false );

        }

        #endregion

        #endregion
    }
}
