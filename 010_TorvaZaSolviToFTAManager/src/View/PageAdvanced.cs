/*
 * Shows the local activation folder and the .lic files directly in it, reloading them each time
 * the page becomes active. Its buttons open the search-path dialog, browse the folder, or open the
 * chosen file or the log through the action handler. AddButton builds the buttons in code, and
 * they stack top to bottom in the order of its calls.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using System;
    using System.Windows.Forms;
    using TorvaZa.SolviTo.FTAManager.Presenter;

    /// <summary>
    /// Files and folders of the activations: the licence search path, the activation folder and
    /// the licence files in it.
    /// </summary>
    internal class PageAdvanced : PageBase
    {
        private FlowLayoutPanel flowLayoutPanel1;
        private Label labelFolder;
        private ListBox listBoxFiles;

        public PageAdvanced(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            this.InitializeComponent();
        }

        public override string PageNavigationTitle
        {
            get { return Strings.NavTitleAdvanced; }
        }

        public override PageID GetPageID
        {
            get { return PageID.Advanced; }
        }

        public override void PageDidBecomeActive()
        {
            // The folder is read from the handler on each activation, so a change made elsewhere
            // appears the next time the page is shown.
            this.labelFolder.Text = actionHandler.LocalActivationFolder;
            this.listBoxFiles.Items.Clear();
            // A missing folder leaves the list empty. GetFiles lists only the top level of the
            // folder, and only the file names are shown.
            if (System.IO.Directory.Exists(actionHandler.LocalActivationFolder))
            {
                foreach (string file in System.IO.Directory.GetFiles(actionHandler.LocalActivationFolder, "*.lic"))
                {
                    this.listBoxFiles.Items.Add(System.IO.Path.GetFileName(file));
                }
            }
        }

        private void buttonSearchPath_Click(object sender, EventArgs e)
        {
            // The dialog is disposed once ShowDialog returns, and its result is not read here.
            using (DialogSearchPath dlg = new DialogSearchPath(this.actionHandler))
            {
                dlg.ShowDialog(this);
            }
        }

        private void buttonFolder_Click(object sender, EventArgs e)
        {
            actionHandler.OnBrowseActivationDirectory(this);
        }

        private void buttonEdit_Click(object sender, EventArgs e)
        {
            // With nothing selected this is null and nothing is opened; otherwise only the bare
            // file name goes to the handler.
            string file = this.listBoxFiles.SelectedItem as string;
            if (file != null)
            {
                actionHandler.OnEditTextFile(this, null, file);
            }
        }

        private void buttonLog_Click(object sender, EventArgs e)
        {
            actionHandler.OnEditLogFile(this);
        }

        /// <summary>
        /// Adds an auto-sized button to the flow panel, so the order of calls decides the stacking.
        /// </summary>
        private void AddButton(string text, EventHandler click)
        {
            Button button = new Button();
            button.AutoSize = true;
            button.Text = text;
            button.Click += click;
            this.flowLayoutPanel1.Controls.Add(button);
        }

        private void InitializeComponent()
        {
            this.flowLayoutPanel1 = new FlowLayoutPanel();
            this.labelFolder = new Label();
            this.listBoxFiles = new ListBox();
            this.flowLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            this.flowLayoutPanel1.Dock = DockStyle.Fill;
            this.flowLayoutPanel1.FlowDirection = FlowDirection.TopDown;
            this.flowLayoutPanel1.WrapContents = false;
            this.flowLayoutPanel1.Padding = new Padding(12);
            this.AddButton("Search path", new EventHandler(this.buttonSearchPath_Click));
            this.flowLayoutPanel1.Controls.Add(this.labelFolder);
            this.AddButton("Activation folder", new EventHandler(this.buttonFolder_Click));
            this.flowLayoutPanel1.Controls.Add(this.listBoxFiles);
            this.AddButton("Edit licence file", new EventHandler(this.buttonEdit_Click));
            this.AddButton("Server log", new EventHandler(this.buttonLog_Click));
            this.labelFolder.AutoSize = true;
            this.labelFolder.Name = "labelFolder";
            this.listBoxFiles.Size = new System.Drawing.Size(420, 140);
            this.listBoxFiles.Name = "listBoxFiles";
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add(this.flowLayoutPanel1);
            this.Name = "PageAdvanced";
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
