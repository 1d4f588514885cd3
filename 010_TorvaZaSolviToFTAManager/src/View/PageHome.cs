/*
 * Builds the start page: a bold title, one link per task page and a block of component versions,
 * stacked top to bottom in a flow panel. The title is placed in InitializeComponent, the links
 * next and the version label last, so the versions sit below the links. Clicking a link only asks
 * the action handler to navigate to that link's page ID. The version text is rebuilt each time the
 * page becomes active.
 */
namespace TorvaZa.SolviTo.FTAManager.View
{
    using System;
    using System.Windows.Forms;
    using TorvaZa.SolviTo.FTAManager.Presenter;

    /// <summary>
    /// The start page: what the manager does, a link to each task, and the versions of its parts.
    /// </summary>
    internal class PageHome : PageBase
    {
        private FlowLayoutPanel flowLayoutPanel1;
        private Label labelTitle;
        private Label labelVersions;

        public PageHome(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            // Must run first, because AddLink and the version label both need flowLayoutPanel1,
            // which is created there.
            this.InitializeComponent();
            this.AddLink(Strings.NavTitleFindAvailableActivations, PageID.FindAvailableActivations);
            this.AddLink(Strings.NavTitleGetNewAct, PageID.GetNewActivations);
            this.AddLink(Strings.NavTitleBorrowActivations, PageID.BorrowActivations);
            this.AddLink(Strings.NavTitleReturnActivations, PageID.ReturnActivations);
            this.AddLink(Strings.NavTitleRehost, PageID.Rehost);
            this.AddLink(Strings.NavTitleManageServer, PageID.ManageServer);
            this.AddLink(Strings.NavTitleAdvanced, PageID.Advanced);
            // Added after the links rather than in InitializeComponent, so the top-down flow puts
            // it at the bottom.
            this.flowLayoutPanel1.Controls.Add(this.labelVersions);
        }

        public override string PageNavigationTitle
        {
            get { return Strings.NavTitleHome; }
        }

        public override PageID GetPageID
        {
            get { return PageID.Home; }
        }

        public override void PageDidBecomeActive()
        {
            // Builds one "name: version" line per component, joined by newlines and read from the
            // handler on each activation.
            this.labelVersions.Text = string.Join(Environment.NewLine, new string[] {
                string.Format("{0}: {1}", Strings.AboutFTACoreDescr, actionHandler.FTACoreVersion),
                string.Format("{0}: {1}", Strings.AboutBoostServiceDescr, actionHandler.FTABoostVersion),
                string.Format("{0}: {1}", Strings.AboutFLEXnetDescr, actionHandler.FLEXnetVersion) });
        }

        private void AddLink(string text, PageID pageID)
        {
            LinkLabel link = new LinkLabel();
            link.AutoSize = true;
            link.Text = text;
            // The 6-pixel top and bottom margins space the links apart vertically.
            link.Margin = new Padding(3, 6, 3, 6);
            // The delegate captures this call's pageID, so each link navigates to its own page.
            link.LinkClicked += delegate { actionHandler.OnNavigationRequest(pageID); };
            this.flowLayoutPanel1.Controls.Add(link);
        }

        private void InitializeComponent()
        {
            this.flowLayoutPanel1 = new FlowLayoutPanel();
            this.labelTitle = new Label();
            this.labelVersions = new Label();
            this.flowLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            this.flowLayoutPanel1.Dock = DockStyle.Fill;
            this.flowLayoutPanel1.FlowDirection = FlowDirection.TopDown;
            this.flowLayoutPanel1.WrapContents = false;
            this.flowLayoutPanel1.Padding = new Padding(12);
            this.flowLayoutPanel1.Controls.Add(this.labelTitle);
            this.labelTitle.AutoSize = true;
            this.labelTitle.Font = new System.Drawing.Font(this.Font.FontFamily, 14F, System.Drawing.FontStyle.Bold);
            this.labelTitle.Text = Strings.NavTitleManageActivations;
            this.labelVersions.AutoSize = true;
            this.labelVersions.Margin = new Padding(3, 24, 3, 3);
            this.labelVersions.Name = "labelVersions";
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add(this.flowLayoutPanel1);
            this.Name = "PageHome";
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
