/*
 * Lets the user choose where the rehost transport file lives, keeping the chosen path in the
 * action handler as it is typed or browsed. The text box drives everything: its TextChanged
 * handler stores every edit through OnSetRehostTransportFile and announces that the Next step's
 * state may have changed. IsNextStepEnabled only tests that the box is not empty. Before leaving
 * the page, the file is read and written back when the rehost goes through internet on another
 * computer.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using TorvaZa.SolviTo.ExceptionManagement;
using TorvaZa.SolviTo.FTAManager.Presenter;
using TorvaZa.SolviTo.FTACore;

namespace TorvaZa.SolviTo.FTAManager.View
{
    public class PageRehostGetTransportFileName : PageBaseStepper
    {
        private IContainer components;
        private TableLayoutPanel tableLayoutPanelOuter;
        private Button buttonBrowse;
        private Label labelPrompt;
        private Label label2;
        private TextBox textBoxFileLocation;
        private Label label1;

        public PageRehostGetTransportFileName(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            InitializeComponent();
        }
        public override string PageNavigationTitle
        {
            get { return Strings.NavTitleRehostGetTransportFileName; }
        }

        public override PageID GetPageID
        {
            get { return PageID.RehostGetTransportFileName; }
        }

        public override void PageDidBecomeActive()
        {
            // Setting the text raises TextChanged, which writes the same path back to the handler
            // and posts the enable notification.
            this.textBoxFileLocation.Text = actionHandler.OnGetRehostTransportFile();
        }

        public override bool IsNextStepEnabled
        {
            get
            {                
                return !String.IsNullOrEmpty(this.textBoxFileLocation.Text);
            }
        }

        /// <summary>
        /// Only the InternetOnAnotherComputer connection type checks the file. A
        /// TransportFileException from Read or Write shows its message and keeps the user on this
        /// page, while other exception types are not caught here.
        /// </summary>
        public override bool NavigateToNextPageApproved()
        {
            ConnectionType type = actionHandler.OnGetRehostConnectionType();

            if (type == ConnectionType.InternetOnAnotherComputer)
            {
                try
                {
                    TransportFile tf = new TransportFile(actionHandler.OnGetRehostTransportFile());

                    tf.Read();
                    tf.Write();        
                }
                catch (TransportFileException ex)
                {
                    MessageBox.Show(this, ex.Message, Strings.CaptionTransportFileError,
                        MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return false;
                }
            }
            
            return true;
        }

        private void buttonBrowse_Click(object sender, EventArgs e)
        {
            // CheckFileExists is off, so the dialog accepts a name for a file that does not exist
            // yet.
            OpenFileDialog saveDlg = new OpenFileDialog();
            saveDlg.CheckFileExists = false;
            saveDlg.Multiselect = false;
            try
            {
                saveDlg.FileName = System.IO.Path.GetFileName(textBoxFileLocation.Text);
                saveDlg.InitialDirectory = System.IO.Path.GetDirectoryName(textBoxFileLocation.Text);                
            }
            catch (Exception ex)
            {
                // If the typed path cannot be split into name and folder, the handler's stored
                // path is tried instead. If that fails too, the dialog opens with its own
                // defaults.
                ExceptionManager.SwallowException(ex);
                try
                {
                    saveDlg.FileName = System.IO.Path.GetFileName(actionHandler.OnGetRehostTransportFile());
                    saveDlg.InitialDirectory = System.IO.Path.GetDirectoryName(actionHandler.OnGetRehostTransportFile());
                }
                catch (Exception innerEx)
                {
                    ExceptionManager.SwallowException(innerEx);
                }
            }

            saveDlg.DefaultExt = "xml";
            saveDlg.Filter = string.Format("{0} (*.xml)|*.xml", Strings.XmlFiles);
            saveDlg.AddExtension = true;
            DialogResult ret = saveDlg.ShowDialog(this);

            if (ret != DialogResult.OK)
                return;

            // Assigning the text goes through TextChanged, so the handler receives the new path
            // without a separate call.
            this.textBoxFileLocation.Text = saveDlg.FileName;
        }

        private void textBoxFileLocation_TextChanged(object sender, EventArgs e)
        {
            actionHandler.OnSetRehostTransportFile(this.textBoxFileLocation.Text);
            NotificationCenter.PostNotification(this, "NextStepEnableUpdated");
        }

        private void textBoxFileLocation_KeyPress(object sender, KeyPressEventArgs e)
        {
            KeyFilter.FilePath(sender, e);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(PageRehostGetTransportFileName));
            this.tableLayoutPanelOuter = new TableLayoutPanel();
            this.buttonBrowse = new Button();
            this.labelPrompt = new Label();
            this.label2 = new Label();
            this.textBoxFileLocation = new TextBox();
            this.label1 = new Label();
            this.tableLayoutPanelOuter.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanelOuter
            // 
            resources.ApplyResources(this.tableLayoutPanelOuter, "tableLayoutPanelOuter");
            this.tableLayoutPanelOuter.Controls.Add(this.buttonBrowse, 2, 1);
            this.tableLayoutPanelOuter.Controls.Add(this.labelPrompt, 0, 0);
            this.tableLayoutPanelOuter.Controls.Add(this.label2, 0, 1);
            this.tableLayoutPanelOuter.Controls.Add(this.textBoxFileLocation, 1, 1);
            this.tableLayoutPanelOuter.Controls.Add(this.label1, 0, 2);
            this.tableLayoutPanelOuter.Name = "tableLayoutPanelOuter";
            // 
            // buttonBrowse
            // 
            resources.ApplyResources(this.buttonBrowse, "buttonBrowse");
            this.buttonBrowse.BackColor = SystemColors.ButtonFace;
            this.buttonBrowse.Name = "buttonBrowse";
            this.buttonBrowse.UseVisualStyleBackColor = false;
            this.buttonBrowse.Click += new EventHandler(this.buttonBrowse_Click);
            // 
            // labelPrompt
            // 
            resources.ApplyResources(this.labelPrompt, "labelPrompt");
            this.tableLayoutPanelOuter.SetColumnSpan(this.labelPrompt, 3);
            this.labelPrompt.Name = "labelPrompt";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // textBoxFileLocation
            // 
            resources.ApplyResources(this.textBoxFileLocation, "textBoxFileLocation");
            this.textBoxFileLocation.Name = "textBoxFileLocation";
            this.textBoxFileLocation.TextChanged += new EventHandler(this.textBoxFileLocation_TextChanged);
            this.textBoxFileLocation.KeyPress += new KeyPressEventHandler(this.textBoxFileLocation_KeyPress);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.tableLayoutPanelOuter.SetColumnSpan(this.label1, 3);
            this.label1.Name = "label1";
            // 
            // PageRehostGetTransportFileName
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = Color.White;
            this.Controls.Add(this.tableLayoutPanelOuter);
            this.Name = "PageRehostGetTransportFileName";
            this.tableLayoutPanelOuter.ResumeLayout(false);
            this.tableLayoutPanelOuter.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
