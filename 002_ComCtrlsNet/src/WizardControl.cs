using System;
using System.Collections;
using System.Windows.Forms;

namespace ComCtrlsNet
{
	/// <summary>
	/// Hosts WizardPage children, one shown at a time, and hands the Back, Next and Finish buttons
	/// to the navigator of the page shown.
	/// </summary>
	public class WizardControl : UserControl
	{
		private Button m_BackButton;
		private Button m_NextButton;
		private Button m_FinishButton;
		private string m_WizardCaption = "";
		private WizardPage m_CurrentPage;

		public WizardControl()
		{
		}

		/// <summary>
		/// The pages in the order they were added.
		/// </summary>
		public IList WizardPages
		{
			get
			{
				ArrayList pages = new ArrayList();
				foreach (Control c in Controls)
					if (c is WizardPage)
						pages.Add(c);
				return pages;
			}
		}

		public WizardPage CurrentPage
		{
			get { return m_CurrentPage; }
		}

		public string WizardCaption
		{
			get { return m_WizardCaption; }
			set { m_WizardCaption = value; }
		}

		public Button BackButton
		{
			get { return m_BackButton; }
			set
			{
				if (m_BackButton != null) m_BackButton.Click -= BackButton_Click;
				m_BackButton = value;
				if (m_BackButton != null) m_BackButton.Click += BackButton_Click;
			}
		}

		public Button NextButton
		{
			get { return m_NextButton; }
			set
			{
				if (m_NextButton != null) m_NextButton.Click -= NextButton_Click;
				m_NextButton = value;
				if (m_NextButton != null) m_NextButton.Click += NextButton_Click;
			}
		}

		public Button FinishButton
		{
			get { return m_FinishButton; }
			set
			{
				if (m_FinishButton != null) m_FinishButton.Click -= FinishButton_Click;
				m_FinishButton = value;
				if (m_FinishButton != null) m_FinishButton.Click += FinishButton_Click;
			}
		}

		/// <summary>
		/// Shows the first page that is not skipped.
		/// </summary>
		public void Start()
		{
			IList pages = WizardPages;
			if (pages.Count > 0)
				ShowPage(((WizardPage)pages[0]).LoadAndHandle(Direction.Forward));
		}

		/// <summary>
		/// Moves from the current page to the neighbouring page that is not skipped, in the given
		/// direction; at either end the current page stays.
		/// </summary>
		public void ShowNavigatedWizardPage(Direction dir)
		{
			if (m_CurrentPage == null)
			{
				Start();
				return;
			}
			WizardPage next = (dir == Direction.Forward) ? m_CurrentPage.NextPage() : m_CurrentPage.PrevPage();
			if (next != null)
				ShowPage(next.LoadAndHandle(dir));
		}

		/// <summary>
		/// Saves the data of every page that was loaded.
		/// </summary>
		public void SaveWizardData()
		{
			foreach (WizardPage page in WizardPages)
				if (page.PageLoaded)
					page.SavePageData();
		}

		private void ShowPage(WizardPage page)
		{
			if (page == null)
				return;
			m_CurrentPage = page;
			foreach (WizardPage p in WizardPages)
				p.Visible = (p == page);
			page.ShowPageData();
		}

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);
			if (m_CurrentPage == null)
				Start();
		}

		private void BackButton_Click(object sender, EventArgs e)
		{
			if (m_CurrentPage != null) m_CurrentPage.BackClickPerformed();
		}

		private void NextButton_Click(object sender, EventArgs e)
		{
			if (m_CurrentPage != null) m_CurrentPage.NextClickPerformed();
		}

		private void FinishButton_Click(object sender, EventArgs e)
		{
			if (m_CurrentPage != null) m_CurrentPage.FinishClickPerformed();
		}
	}
}
