#region Using directives

using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using TorvaZa.SolviTo.FTAManager.Presenter;
using TorvaZa.SolviTo.FTACore;

#endregion

namespace TorvaZa.SolviTo.FTAManager.View {
    public class PageGetHostIDFile : PageBaseStepper {

        private System.ComponentModel.IContainer components = null;
        private TableLayoutPanel tableLayoutPanelOuter;
        private Label labelPrompt;
        private Label label2;
        private TextBox textBoxFileLocation;
        private Button buttonBrowse;
        private Label label3;
        private TextBox textBoxFileName;

        public PageGetHostIDFile( PageBase parentPage, IUserActionHandler actionHandler ) :
            base( parentPage, actionHandler ) {

            InitializeComponent();
            string defaultFileName = Strings.DefaultTransportFileName;

            actionHandler.OnSetHostIDTransportFileName( defaultFileName );
            textBoxFileName.Text = defaultFileName;

            if (labelPrompt.Text.Contains( "{0}" )) {
                labelPrompt.Text = string.Format( labelPrompt.Text, Strings.DefaultTransportFileName );
            }
        }

        #region PageBaseStepper Implementation

        public override string PageNavigationTitle {
            get { return Strings.NavTitleGetHostIDFile; }
        }

        public override PageID GetPageID {
            get {
                return PageID.GetNewActivationStepGetHostIDFile;
            }
        }

        public override void PageDidBecomeActive() {
            string defaultFilePath = actionHandler.GetDefaultHostIDFileLocation();
            actionHandler.OnSetHostIDTransportFilePath( defaultFilePath );
            textBoxFileLocation.Text = defaultFilePath;
        }

        public override bool IsNextStepEnabled {
            get {
                return !string.IsNullOrEmpty( textBoxFileLocation.Text ) && !string.IsNullOrEmpty( textBoxFileName.Text );
            }
        }

        public override bool NavigateToNextPageApproved() {
            string fileName = textBoxFileName.Text.Trim();
            if (!fileName.ToLower().EndsWith( ".xml" )) {
                fileName += ".xml";
            }

            string filePath = textBoxFileLocation.Text.Trim();

            //Check to see if the combination of file location and name is valid for a filesystem.
            try {
                Path.Combine( filePath, fileName );
            }
            catch (ArgumentException) {
                //We don't have a valid combination of filename and location.
                MessageBox.Show( this, Strings.HostIDFilePathInvalid, Strings.HostIDFileErrorCaption, MessageBoxButtons.OK, MessageBoxIcon.Error );
                return false;
            }

            actionHandler.OnSetHostIDTransportFilePath( filePath );
            actionHandler.OnSetHostIDTransportFileName( fileName );
            return true;
        }

        #endregion

        private void buttonBrowse_Click( object sender, EventArgs e ) {
            FolderBrowserDialog dlg = new FolderBrowserDialog();
            dlg.RootFolder = Environment.SpecialFolder.Desktop;
            dlg.SelectedPath = textBoxFileLocation.Text;
            dlg.Description = Strings.HostIDFolderBrowserPrompt;

            DialogResult result = dlg.ShowDialog( this );
            if (DialogResult.OK == result) {
                textBoxFileLocation.Text = dlg.SelectedPath;
            }
        }

        private void textBoxes_TextChanged( object sender, EventArgs e ) {
            NotificationCenter.PostNotification( this, "NextStepEnableUpdated" );
        }

        private void textBoxFilePath_KeyPress( object sender, KeyPressEventArgs e ) {
            KeyFilter.FilePath( sender, e );
        }

        private void textBoxFileName_KeyPress( object sender, KeyPressEventArgs e ) {
            KeyFilter.FileName( sender, e );
        }

        #region Designer Code

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing ) {
            if (disposing) {
                if (components != null) {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Component Designer Generated Code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( PageGetHostIDFile ) );
            this.tableLayoutPanelOuter = new System.Windows.Forms.TableLayoutPanel();
            this.buttonBrowse = new System.Windows.Forms.Button();
            this.labelPrompt = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.textBoxFileLocation = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.textBoxFileName = new System.Windows.Forms.TextBox();
            this.tableLayoutPanelOuter.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanelOuter
            // 
            resources.ApplyResources( this.tableLayoutPanelOuter, "tableLayoutPanelOuter" );
            this.tableLayoutPanelOuter.Controls.Add( this.buttonBrowse, 2, 1 );
            this.tableLayoutPanelOuter.Controls.Add( this.labelPrompt, 0, 0 );
            this.tableLayoutPanelOuter.Controls.Add( this.label2, 0, 1 );
            this.tableLayoutPanelOuter.Controls.Add( this.textBoxFileLocation, 1, 1 );
            this.tableLayoutPanelOuter.Controls.Add( this.label3, 0, 2 );
            this.tableLayoutPanelOuter.Controls.Add( this.textBoxFileName, 1, 2 );
            this.tableLayoutPanelOuter.Name = "tableLayoutPanelOuter";
            // 
            // buttonBrowse
            // 
            resources.ApplyResources( this.buttonBrowse, "buttonBrowse" );
            this.buttonBrowse.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.buttonBrowse.Name = "buttonBrowse";
            this.buttonBrowse.UseVisualStyleBackColor = false;
            this.buttonBrowse.Click += new System.EventHandler( this.buttonBrowse_Click );
            // 
            // labelPrompt
            // 
            resources.ApplyResources( this.labelPrompt, "labelPrompt" );
            this.tableLayoutPanelOuter.SetColumnSpan( this.labelPrompt, 3 );
            this.labelPrompt.Name = "labelPrompt";
            // 
            // label2
            // 
            resources.ApplyResources( this.label2, "label2" );
            this.label2.Name = "label2";
            // 
            // textBoxFileLocation
            // 
            resources.ApplyResources( this.textBoxFileLocation, "textBoxFileLocation" );
            this.textBoxFileLocation.Name = "textBoxFileLocation";
            this.textBoxFileLocation.TextChanged += new System.EventHandler( this.textBoxes_TextChanged );
            this.textBoxFileLocation.KeyPress += new System.Windows.Forms.KeyPressEventHandler( this.textBoxFilePath_KeyPress );
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // textBoxFileName
            // 
            resources.ApplyResources(this.textBoxFileName, "textBoxFileName");
            this.textBoxFileName.Name = "textBoxFileName";
            this.textBoxFileName.TextChanged += new System.EventHandler(this.textBoxes_TextChanged);
            this.textBoxFileName.KeyPress += new KeyPressEventHandler(this.textBoxFileName_KeyPress);
            // 
            // PageGetHostIDFile
            // 
            resources.ApplyResources( this, "$this" );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add( this.tableLayoutPanelOuter );
            this.Name = "PageGetHostIDFile";
            this.tableLayoutPanelOuter.ResumeLayout( false );
            this.tableLayoutPanelOuter.PerformLayout();
            this.ResumeLayout( false );

        }

        #endregion

        #endregion
    }
}
