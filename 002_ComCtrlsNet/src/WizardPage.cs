/*
 * Represents one wizard page as a panel that fills its parent and delegates its page behaviour to
 * an IWizardPageNavigator. The page must sit inside a WizardControl, and the order of that
 * control's WizardPages list defines next and previous. The navigator must be assigned before any
 * member that calls it. A page counts as skipped when its navigator's Skip returns true, and
 * IsFirstPage, IsLastPage and LoadAndHandle all walk past such pages. Showing, click handling and
 * saving reach the navigator only when it also implements the matching interface; otherwise they
 * do nothing.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace ComCtrlsNet
{
	public class WizardPage : System.Windows.Forms.Panel
	{
        /// <summary>
        /// Set by LoadPageData so that LoadAndHandle loads each page's data only once; clearing it
        /// through PageLoaded forces a reload on the next visit.
        /// </summary>
        private bool m_PageLoaded;
        private IWizardPageNavigator m_WPNavigator;

        public WizardPage()
        {
            // Each page fills the wizard's content area.
            base.Dock = DockStyle.Fill;
        }

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
        }

        /// <summary>
        /// Hidden from the property grid and code completion, since the constructor already fixes
        /// docking to Fill.
        /// </summary>
        [Browsable(false)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public override DockStyle Dock
        {
            get
            {
                return base.Dock;
            }
        }

        [Browsable(true)]
        [EditorBrowsable(EditorBrowsableState.Always)]
        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                base.Text = value;
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public WizardControl WizardControl
        {
            // Casts Parent, so a page placed in any other container throws InvalidCastException,
            // and a page with no parent yields null.
            get
            {
                return (WizardControl)Parent;
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IWizardPageNavigator WizardPageNavigator
        {
            get
            {
                return m_WPNavigator;
            }
            set
            {
                // Null is rejected, so once a navigator is set it is never null again; before the
                // first assignment it is null, and any call that uses it throws.
                if(value == null){
                    throw new ArgumentException("WizardPageNavigator reference not set to an instance of an object.", "value");
                }
                m_WPNavigator = value;
            }
        }
        
        public WizardPage NextPage()
        {
            // A page missing from the list gets index -1, which passes this test whenever the list
            // is non-empty and so returns the first page.
            if(WizardControl.WizardPages.IndexOf(this) < WizardControl.WizardPages.Count -1){
                return (WizardPage)WizardControl.WizardPages[WizardControl.WizardPages.IndexOf(this) + 1];
            }

            return null;
        }

        public WizardPage PrevPage()
        {
            // Neither index 0 nor a page missing from the list (index -1) has a previous page.
            if(WizardControl.WizardPages.IndexOf(this) > 0){
                return (WizardPage)WizardControl.WizardPages[WizardControl.WizardPages.IndexOf(this) - 1];
            }
            
            return null;
        }

        public virtual bool IsLastPage
        {
            get
            {
                int i = WizardControl.WizardPages.IndexOf(this);

                // The page is last when every page after it skips; with pages A, B and C where
                // only C skips, B is last.
                if (i < WizardControl.WizardPages.Count - 1){

                    for(int j = i + 1; j < WizardControl.WizardPages.Count; j++){
                        if(((WizardPage)WizardControl.WizardPages[j]).SkipTest() == false){
                            return false;
                        }
                    }
                    return true;
                }

                return true;
            }
        }

        public virtual bool IsFirstPage
        {
            get
            {
                int i = WizardControl.WizardPages.IndexOf(this);

                // Mirrors IsLastPage but scans earlier pages, from the nearest back to the first;
                // with A, B and C where only A skips, B is first.
                if (i > 0){

                    for(int j = i - 1; j >= 0; j--){
                        if(((WizardPage)WizardControl.WizardPages[j]).SkipTest() == false){
                            return false;
                        }
                    }
                    return true;
                }

                return true;
            }
        }

        public bool SkipTest()
        {
            return m_WPNavigator.Skip();
        }

        public void LoadPageData()
        {
            m_WPNavigator.LoadPageData();
            // The flag is set only after the navigator returns, so a load that throws is attempted
            // again on the next visit.
            m_PageLoaded = true;
        }

        public void ShowPageData()
        {
            if(m_WPNavigator as IVisualPageNavigator != null){
                ((IVisualPageNavigator)m_WPNavigator).ShowPageData();
            }
        }

        public void HandleNavigation()
        {
            m_WPNavigator.HandleNavigation();
        }

        /// <summary>
        /// Click notifications reach only navigators that implement IHandlingPageNavigator; for all
        /// others these calls do nothing.
        /// </summary>
        public void BackClickPerformed()
        {
            if(m_WPNavigator as IHandlingPageNavigator != null){
                ((IHandlingPageNavigator)m_WPNavigator).BackClick();
            }
        }

        public void NextClickPerformed()
        {
            if(m_WPNavigator as IHandlingPageNavigator != null){
                ((IHandlingPageNavigator)m_WPNavigator).NextClick();
            }
        }

        public void FinishClickPerformed()
        {
            if(m_WPNavigator as IHandlingPageNavigator != null){
                ((IHandlingPageNavigator)m_WPNavigator).FinishClick();
            }
        }

        /// <summary>
        /// Saving applies only when the navigator implements IStoragePageNavigator.
        /// </summary>
        public void SavePageData()
        {
            if(m_WPNavigator as IStoragePageNavigator != null){
                ((IStoragePageNavigator)m_WPNavigator).SavePageData();
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool PageLoaded
        {
            get
            {
                return m_PageLoaded;
            }
            set
            {
                m_PageLoaded = value;
            }
        }

        public virtual WizardPage LoadAndHandle(Direction dir)
        {
            // A page that does not skip loads its data on the first visit, lets its navigator
            // handle the arrival, and becomes the current page.
            if(this.SkipTest() == false){

                if(this.PageLoaded == false){
                    this.LoadPageData();
                }

                this.HandleNavigation();

                return this;
            }else{

                WizardPage wp = null;

                // A skipped page passes the request to its neighbour in the same direction; a
                // direction other than these two leaves wp null.
                switch(dir){
                    case Direction.Forward:
                        wp = this.NextPage();
                        break;
                    case Direction.Backward:
                        wp = this.PrevPage();
                        break;
                }

                if(wp != null){

                    // Recursion continues through consecutive skipped pages: going forward from A
                    // where A and B skip but C does not loads and returns C, while running past
                    // either end returns null.
                    return wp.LoadAndHandle(dir);
                }

                return null;
            }
        }
	}
}
