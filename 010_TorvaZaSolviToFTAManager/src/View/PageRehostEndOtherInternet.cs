/*
 * Closing page for a rehost whose transport file is to be carried to another computer with
 * internet access. On activation it shows a message naming the transport file path, and its button
 * opens the folder that holds that file. Both steps read the path from the action handler each
 * time.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using TorvaZa.SolviTo.FTACore;
using TorvaZa.SolviTo.FTAManager.Presenter;

namespace TorvaZa.SolviTo.FTAManager.View
{
    public class PageRehostEndOtherInternet : PageBaseStepper
    {
        private IContainer components;
        private FlowLayoutPanel flowLayoutPanel1;
        private Label label1;
        private GrowableTextBox textBoxLocation;
        private Label label2;
        private Button buttonGoToLocation;
        private Label label3;

        public PageRehostEndOtherInternet(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            InitializeComponent();
        }
        public override string PageNavigationTitle
        {
            get { return Strings.NavTitleRehostEndOtherInternet; }
        }

        public override PageID GetPageID
        {
            get { return PageID.RehostEndOtherInternet; }
        }

        /// <summary>
        /// The read-only text box gets the path formatted into the TransportFileCreatedMessage
        /// text, so that text needs a placeholder for the path to appear.
        /// </summary>
        public override void PageDidBecomeActive()
        {
            ClearHistory();
            this.textBoxLocation.Text = string.Format(Strings.TransportFileCreatedMessage,
               actionHandler.OnGetRehostTransportFile());
        }

        /// <summary>
        /// Only the directory part of the stored path is passed on.
        /// </summary>
        private void buttonGoToLocation_Click(object sender, EventArgs e)
        {
            actionHandler.OnBrowseDirectory(this, Path.GetDirectoryName(actionHandler.OnGetRehostTransportFile()));            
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
            ComponentResourceManager resources = new ComponentResourceManager(typeof(PageRehostEndOtherInternet));
            this.flowLayoutPanel1 = new FlowLayoutPanel();
            this.label1 = new Label();
            this.textBoxLocation = new GrowableTextBox();
            this.label3 = new Label();
            this.buttonGoToLocation = new Button();
            this.label2 = new Label();
            this.flowLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Controls.Add(this.label1);
            this.flowLayoutPanel1.Controls.Add(this.textBoxLocation);
            this.flowLayoutPanel1.Controls.Add(this.label3);
            this.flowLayoutPanel1.Controls.Add(this.buttonGoToLocation);
            this.flowLayoutPanel1.Controls.Add(this.label2);
            resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // textBoxLocation
            // 
            resources.ApplyResources(this.textBoxLocation, "textBoxLocation");
            this.textBoxLocation.BackColor = Color.White;
            this.textBoxLocation.Name = "textBoxLocation";
            this.textBoxLocation.ReadOnly = true;
            this.textBoxLocation.TabStop = false;
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // buttonGoToLocation
            // 
            resources.ApplyResources(this.buttonGoToLocation, "buttonGoToLocation");
            this.buttonGoToLocation.BackColor = SystemColors.ButtonFace;
            this.buttonGoToLocation.Name = "buttonGoToLocation";
            this.buttonGoToLocation.UseVisualStyleBackColor = false;
            this.buttonGoToLocation.Click += new EventHandler(this.buttonGoToLocation_Click);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // PageRehostEndOtherInternet
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = Color.White;
            this.Controls.Add(this.flowLayoutPanel1);
            this.Name = "PageRehostEndOtherInternet";
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
