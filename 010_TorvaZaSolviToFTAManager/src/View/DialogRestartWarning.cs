/*
 * Builds a fixed-size modal confirmation whose buttons set DialogResult, so ShowDialog returns OK
 * or Cancel.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using System.Drawing;
    using System.Windows.Forms;

    /// <summary>
    /// Warns that saving the search path restarts the licence server; OK goes on, Cancel keeps
    /// editing.
    /// </summary>
    internal class DialogRestartWarning : Form
    {
        private Label labelWarning;
        private FlowLayoutPanel flowLayoutPanelButtons;
        private Button buttonOK;
        private Button buttonCancel;

        public DialogRestartWarning()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Enter and Escape act as OK and Cancel through AcceptButton and CancelButton, and the
        /// right-to-left flow puts Cancel, added first, at the right edge.
        /// </summary>
        private void InitializeComponent()
        {
            this.labelWarning = new Label();
            this.flowLayoutPanelButtons = new FlowLayoutPanel();
            this.buttonOK = new Button();
            this.buttonCancel = new Button();
            this.SuspendLayout();
            this.labelWarning.Dock = DockStyle.Fill;
            this.labelWarning.Padding = new Padding(8);
            this.labelWarning.Text = "Saving this search path restarts the licence server.";
            this.flowLayoutPanelButtons.Dock = DockStyle.Bottom;
            this.flowLayoutPanelButtons.AutoSize = true;
            this.flowLayoutPanelButtons.FlowDirection = FlowDirection.RightToLeft;
            this.flowLayoutPanelButtons.Controls.Add(this.buttonCancel);
            this.flowLayoutPanelButtons.Controls.Add(this.buttonOK);
            this.buttonOK.DialogResult = DialogResult.OK;
            this.buttonOK.Text = "OK";
            this.buttonCancel.DialogResult = DialogResult.Cancel;
            this.buttonCancel.Text = "Cancel";
            this.AcceptButton = this.buttonOK;
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new Size(380, 140);
            this.Controls.Add(this.labelWarning);
            this.Controls.Add(this.flowLayoutPanelButtons);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MinimizeBox = false;
            this.MaximizeBox = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Name = "DialogRestartWarning";
            this.ResumeLayout(false);
        }
    }
}
