/*
 * Drives navigation for one wizard page on its owning WizardControl. It enables Back and Next,
 * sets the form caption, and moves between pages or saves and closes on a click. Skip and the
 * page-data methods are empty hooks.
 */
namespace ComCtrlsNet
{
	public class PageNavigator : IStoragePageNavigator, IHandlingPageNavigator, IVisualPageNavigator, IWizardPageNavigator
	{
		/* Private Instance Variables */
		protected WizardControl m_Owner;
		protected WizardPage m_Page;

		/* Constructors */
		public PageNavigator(WizardControl owner, WizardPage page)
		{
			m_Owner = owner;
			m_Page = page;
			// The page is linked back to this navigator when the navigator is built.
			m_Page.WizardPageNavigator = this;
		}

		/* Public Methods */
		public virtual bool Skip()
		{
			return false;
		}

		public virtual void HandleNavigation()
		{
			if (m_Owner.BackButton != null)
			{
				if (m_Page.IsFirstPage == true)
					m_Owner.BackButton.Enabled = false;
				else
					m_Owner.BackButton.Enabled = true;
			}
			if (m_Owner.NextButton != null)
			{
				// With a separate Finish button, Next is disabled on the last page; without one,
				// Next stays enabled and its caption changes to "Finish".
				if (m_Owner.FinishButton != null)
				{
					if (m_Page.IsLastPage == true)
						m_Owner.NextButton.Enabled = false;
					else
						m_Owner.NextButton.Enabled = true;
				}
				else
				{
					m_Owner.NextButton.Enabled = true;
					if (m_Page.IsLastPage == true)
						m_Owner.NextButton.Text = "Finish";
					else
						m_Owner.NextButton.Text = "Next >";
				}
			}
			// Example: caption "Setup" and page text "Options" give "Setup - Options".
			if (m_Owner.ParentForm != null)
				m_Owner.ParentForm.Text = m_Owner.WizardCaption + " - " + m_Page.Text;
		}

		public virtual void BackClick()
		{
			m_Owner.ShowNavigatedWizardPage(Direction.Backward);
		}

		public virtual void NextClick()
		{
			if (m_Page.IsLastPage == false)
				m_Owner.ShowNavigatedWizardPage(Direction.Forward);
			else
			{
				// Next saves and closes only when there is no Finish button; otherwise a click on
				// the last page does nothing.
				if (m_Owner.FinishButton == null)
				{
					m_Owner.SaveWizardData();
					m_Owner.ParentForm.Close();
				}
			}
		}

		public virtual void FinishClick()
		{
			m_Owner.SaveWizardData();
			m_Owner.ParentForm.Close();
		}

		public virtual void LoadPageData()
		{
		}

		public virtual void ShowPageData()
		{
		}

		public virtual void SavePageData()
		{
		}

	} // class PageNavigator

} // namespace ComCtrlsNet
