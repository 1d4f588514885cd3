/*
 * Hosts every task page in the right panel of a split window, shows one page at a time, and keeps
 * the task list on the left in step with it. A list click or the first load sends a navigation
 * request to the action handler instead of switching directly. NavigateToPage does the switch and
 * finds the top-level page that holds the requested page, either as itself or as a descendant. The
 * IView members let the handler drive one progress form at a time and fill page grids. Windows
 * device-change messages are passed on as a notification.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.IO;
    using System.Windows.Forms;
    using TorvaZa.SolviTo.FTACore;
    using TorvaZa.SolviTo.FTAManager.Presenter;

    /// <summary>
    /// The manager's main window: the task list on the left, the page of the chosen task on the
    /// right, the progress form of long operations, help, and the device-change notice.
    /// </summary>
    internal class MainForm : Form, IView
    {
        /// <summary>
        /// Windows message that reports a change in devices or in the hardware configuration.
        /// </summary>
        private const int WM_DEVICECHANGE = 0x0219;

        private IUserActionHandler actionHandler;
        /// <summary>
        /// Top-level pages in list order, so an index here matches the same index in listBoxTasks
        /// because AddPage adds to both.
        /// </summary>
        private List<PageBase> pages = new List<PageBase>();
        private PageFindActivations pageFindActivations;
        private PageBorrowActivations pageBorrowActivations;
        private PageReturnActivations pageReturnActivations;
        /// <summary>
        /// Each Create call replaces this form, and the other ProgressForm members act on the
        /// latest one.
        /// </summary>
        private ProgressForm progressForm;

        private SplitContainer splitContainer;
        private ListBox listBoxTasks;
        private Button buttonHelp;

        public MainForm(IUserActionHandler actionHandler)
        {
            this.actionHandler = actionHandler;
            this.InitializeComponent();

            // These three pages are kept in fields because IView members reach into their grids
            // and child pages. Every page here is top-level, so each gets a null parent.
            this.pageFindActivations = new PageFindActivations(null, actionHandler);
            this.pageBorrowActivations = new PageBorrowActivations(null, actionHandler);
            this.pageReturnActivations = new PageReturnActivations(null, actionHandler);
            // The order of these calls fixes both the task list order and the index that
            // NavigateToPage uses.
            this.AddPage(new PageHome(null, actionHandler));
            this.AddPage(this.pageFindActivations);
            this.AddPage(new PageGetNewActivation(null, actionHandler));
            this.AddPage(this.pageBorrowActivations);
            this.AddPage(this.pageReturnActivations);
            this.AddPage(new PageRehost(null, actionHandler));
            this.AddPage(new PageManageServer(null, actionHandler));
            this.AddPage(new PageAdvanced(null, actionHandler));
        }

        private void AddPage(PageBase page)
        {
            // Pages start hidden, and NavigateToPage makes one visible.
            page.Dock = DockStyle.Fill;
            page.Visible = false;
            this.pages.Add(page);
            this.splitContainer.Panel2.Controls.Add(page);
            this.listBoxTasks.Items.Add(page.PageNavigationTitle);
        }

        /// <summary>
        /// The page on show, with the pages that lead to it.
        /// </summary>
        public PageBase CurrentPage
        {
            // Returns the first visible page, or null before any navigation.
            get { return this.pages.Find(delegate(PageBase p) { return p.Visible; }); }
        }

        #region IView
        public IListFacade<FeatureInfo> ListBorrow
        {
            // Each read wraps the grid in a new facade; the borrow grid sits on the first child
            // page of the borrow task.
            get { return new ListFacadeBorrow(((PageBorrowSelect)this.pageBorrowActivations.ChildPages[0]).GridBorrow); }
        }

        public IListFacade<FeatureInfo> ListFindActivations
        {
            get { return new ListFacadeFindActivations(this.pageFindActivations.DataGridActivations); }
        }

        public void NavigateToPage(PageID pageID)
        {
            // An ID held by no page leaves the display unchanged.
            int index = this.pages.FindIndex(delegate(PageBase p) { return Holds(p, pageID); });
            if (index < 0)
            {
                return;
            }
            for (int i = 0; i < this.pages.Count; i++)
            {
                this.pages[i].Visible = i == index;
            }
            // Assigning only when the selection differs avoids a second SelectedIndexChanged. When
            // that event does fire, the page is already visible, so the handler sends no new
            // request.
            if (this.listBoxTasks.SelectedIndex != index)
            {
                this.listBoxTasks.SelectedIndex = index;
            }
            // The requested ID, which may belong to a child, is passed on to the top-level page.
            this.pages[index].NavigateTo(pageID);
        }

        /// <summary>
        /// Searches the page tree depth first, and a null ChildPages counts as a leaf.
        /// </summary>
        private static bool Holds(PageBase page, PageID pageID)
        {
            if (page.GetPageID == pageID)
            {
                return true;
            }
            IList<PageBase> children = page.ChildPages;
            if (children == null)
            {
                return false;
            }
            foreach (PageBase child in children)
            {
                if (Holds(child, pageID))
                {
                    return true;
                }
            }
            return false;
        }

        public void ProgressFormCreate(string title)
        {
            this.progressForm = new ProgressForm(title, string.Empty, false);
        }

        public void ProgressFormIndeterminateCreate(string title, string status)
        {
            this.progressForm = new ProgressForm(title, status, true);
        }

        public void ProgressFormShowModal()
        {
            // ShowDialog blocks until the form closes and the form is then disposed, so another
            // Create is needed before the next show.
            this.progressForm.ShowDialog(this);
            this.progressForm.Dispose();
        }

        public void ProgressFormWaitForLoad()
        {
            this.progressForm.WaitForLoad();
        }

        public void ProgressFormReportProgress(string text, int progress)
        {
            this.progressForm.ReportProgress(text, progress);
        }

        public void ProgressFormAddResult(string text)
        {
            this.progressForm.AddResult(text);
        }

        public void ProgressFormClose()
        {
            this.progressForm.Finish();
        }

        public bool ProgressFormUserCanceled
        {
            get { return this.progressForm.UserCanceled; }
        }

        public void SetBorrowedFeatures(List<FeatureInfo> features)
        {
            // When the caller is not on the UI thread, the call is posted there with BeginInvoke
            // and returns at once; on the UI thread it runs directly.
            if (this.InvokeRequired)
            {
                this.BeginInvoke((MethodInvoker)delegate { this.SetBorrowedFeatures(features); });
                return;
            }
            ((PageReturnSelect)this.pageReturnActivations.ChildPages[0]).SetBorrowedFeatures(features);
        }

        public void SetRefreshFeaturesEnabled(bool enabled)
        {
            if (this.InvokeRequired)
            {
                this.BeginInvoke((MethodInvoker)delegate { this.SetRefreshFeaturesEnabled(enabled); });
                return;
            }
            this.pageFindActivations.RefreshButtonEnable = enabled;
        }

        public void ShowHelp(string helpFile, int topic)
        {
            // A missing help file is reported in a warning box and no help is opened.
            if (!File.Exists(helpFile))
            {
                MessageBox.Show(this, string.Format(Strings.HelpErrorFileNotFound, helpFile), Strings.HelpErrorCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            // The topic number is passed as a string topic ID.
            Help.ShowHelp(this, helpFile, HelpNavigator.TopicId, topic.ToString());
        }
        #endregion

        /// <summary>
        /// A device arriving or leaving (a USB drive, a dongle) is posted to the pages that list
        /// drives.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            // Base processing runs first. Every device-change subtype, arrival or removal alike,
            // posts the same notification.
            base.WndProc(ref m);
            if (m.Msg == WM_DEVICECHANGE)
            {
                NotificationCenter.PostNotification(this, "DeviceChange");
            }
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // The first page is chosen through a request to the handler, not set here.
            this.actionHandler.OnNavigationRequest(PageID.Home);
        }

        private void listBoxTasks_SelectedIndexChanged(object sender, EventArgs e)
        {
            int index = this.listBoxTasks.SelectedIndex;
            // An index of -1 (no selection) is ignored, and selecting the page already on show
            // sends no request.
            if (index >= 0 && !this.pages[index].Visible)
            {
                this.actionHandler.OnNavigationRequest(this.pages[index].GetPageID);
            }
        }

        private void buttonHelp_Click(object sender, EventArgs e)
        {
            PageBase page = this.CurrentPage;
            // Help asked for with no visible page gets an empty context list.
            this.actionHandler.OnLearnMoreRequest(page == null ? new List<PageID>() : page.PageContext);
        }

        private void InitializeComponent()
        {
            this.splitContainer = new SplitContainer();
            this.listBoxTasks = new ListBox();
            this.buttonHelp = new Button();
            this.splitContainer.Panel1.SuspendLayout();
            this.splitContainer.SuspendLayout();
            this.SuspendLayout();
            this.splitContainer.Dock = DockStyle.Fill;
            this.splitContainer.FixedPanel = FixedPanel.Panel1;
            this.splitContainer.SplitterDistance = 200;
            this.splitContainer.Panel1.Controls.Add(this.listBoxTasks);
            this.splitContainer.Panel1.Controls.Add(this.buttonHelp);
            this.listBoxTasks.Dock = DockStyle.Fill;
            this.listBoxTasks.IntegralHeight = false;
            this.listBoxTasks.Name = "listBoxTasks";
            this.listBoxTasks.SelectedIndexChanged += new EventHandler(this.listBoxTasks_SelectedIndexChanged);
            this.buttonHelp.Dock = DockStyle.Bottom;
            this.buttonHelp.Name = "buttonHelp";
            this.buttonHelp.Text = "Help";
            this.buttonHelp.Click += new EventHandler(this.buttonHelp_Click);
            this.ClientSize = new Size(1000, 680);
            this.Controls.Add(this.splitContainer);
            this.Name = "MainForm";
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = Strings.NavTitleManageActivations;
            this.splitContainer.Panel1.ResumeLayout(false);
            this.splitContainer.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
