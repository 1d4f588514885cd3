using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TorvaZa.SolviTo.FTAManager.Presenter;

namespace TorvaZa.SolviTo.FTAManager.View
{
    /// <summary>
    /// A UserControl that has the most basic functionality to represent a page in the 'FTA Manager' application.
    /// It is the foundation of all the pages. 
    /// 
    /// A page is like a tab. It can be displayed by itself, or contained in another parent page. The parent page 
    /// and child pages are ordered, like tabs, and one can be active while the others are inactive.
    /// 
    /// In addition, a page holds a user action handler that it can use for requests that originated from the user.
    /// </summary>
    public class PageBase : UserControl
    {
        protected IUserActionHandler actionHandler;
        protected PageBase parentPage;

        /// <summary>
        /// This field is null if the page chain is going it's first iteration, but is necessary to compare the previous 
        /// context to the new context for future iterations.
        /// A context is a list of PageIDs that lead to the page being the current display (or an inner display).
        /// </summary>
        List<PageID> previousPageContext;
        
        /// <summary>
        /// Constructs a new page that has no parent and no user action handler.
        /// </summary>
        public PageBase() : this(null, null)
        {
        }

        /// <summary>
        /// Constructs a new page that has a parent and a user action handler.
        /// </summary>
        /// <param name="parentPage">The new page's parent page.</param>
        /// <param name="actionHandler">The user action handler that the new page can use if the user does something that requires 
        /// action from the program.</param>
        public PageBase(PageBase parentPage, IUserActionHandler actionHandler)
        {
            this.parentPage = parentPage;
            this.actionHandler = actionHandler;
        }

        /// <summary>
        /// Gets the user-readable title of the page. This is needed as a placeholder on backtracking or forward tracking.
        /// </summary>
        public virtual string PageNavigationTitle
        {
            // Throws by default, so NavigateTo and PageContext fail on any page that does not
            // override it.
            get { throw new NotImplementedException("Derived classes must override the PageNavigationTitle property."); }
        }

        /// <summary>
        /// Gets the identifier of the page such that the page chain can be updated when something occurs outside of its sight such as 
        /// a page gets navigated to internally.
        /// </summary>
        public virtual PageID GetPageID
        {
            get { throw new NotImplementedException("Derived classes must override the PageID property."); }
        }

        /// <summary>
        /// Gets the page that is the furthest child of itself. The natural order of the page chain is going from the root page to
        /// the leaf (furthest child) page.
        /// A root page is a page that has no parent page, and a leaf page has itself as the leaf page.
        /// </summary>
        public virtual PageBase GetLeafPage
        {
            // Pages with children override this to follow the active child; the chain leaf to root
            // is walked through ParentPage.
            get { return this; }
        }

        /// <summary>
        /// The parent page of this page. It is null if the page has no parent.  
        /// </summary>
        public PageBase ParentPage
        {
            get { return parentPage; }
        }

        /// <summary>
        /// Gets the list of pages that have this page as the parent. If there are no children, it is null.
        /// </summary>
        public virtual IList<PageBase> ChildPages
        {
            get { return null; }
        }

        /// <summary>
        /// Activates the child page at the given index.
        /// </summary>
        /// <param name="index">The index of the child page to activate.</param>
        public virtual void ActivateChildAtIndex(int index)
        {
        }

        /// <summary>
        /// Performs additional caller-defined actions when the page becomes active in a series of navigation of page chains. 
        /// Note that it applies to all pages in a page chain.
        /// </summary>
        public virtual void PageDidBecomeActive()
        {
        }

        /// <summary>
        /// A helper function for NavigateTo to use recursion. 
        /// </summary>
        /// <param name="pageID">The ID of the page that needs be navigated to.</param>
        /// <returns>True if the PageID matches the GetPageID property, and False otherwise. When one of the inner pages
        /// matches, it is activated here and the parent page is asked to activate this page.</returns>
        private bool InnerNavigateTo(PageID pageID)
        {
            // PageID is compared with ==, which for a reference type is identity unless PageID
            // defines the operator.
            if (this.GetPageID == pageID)
            {
                return true;
            }
            IList<PageBase> pages = this.ChildPages;
            if (pages == null)
            {
                return false;
            }
            int pageIndex = 0;
            // The index counts positions in ChildPages and must match the index
            // ActivateChildAtIndex expects.
            foreach (PageBase page in this.ChildPages)
            {
                if (page.InnerNavigateTo(pageID))
                {
                    // Activation runs bottom-up: the deepest match activates first, then each
                    // parent activates the child holding it.
                    this.ActivateChildAtIndex(pageIndex);
                    if (this.ParentPage == null)
                    {
                        break;
                    }
                    else
                    {
                        // Asks the parent to find and activate this page by its own ID; that call
                        // searches the parent's children again.
                        this.ParentPage.InnerNavigateTo(this.GetPageID);
                    }
                    break;
                }
                pageIndex++;
            }
            // Always false unless this page itself matches, so a match below does not propagate
            // through the return value.
            return false;
        }

        /// <summary>
        /// Reset the page to its initial/default state;
        /// </summary>
        public virtual void Reset()
        {
        }

        /// <summary>
        /// Navigates to a specified page - it is now visible and its ancestors are visible as well.
        /// </summary>
        /// <param name="pageID">The ID of the page to navigate to.</param>
        public void NavigateTo(PageID pageID)
        {
            // A page already in the previous context keeps its state; only a page newly entered is
            // reset.
            bool resetRequested = true;
            if (previousPageContext != null)
            {
                foreach (PageID page in previousPageContext)
                {
                    if (page == pageID)
                    {
                        resetRequested = false;
                        break;
                    }
                }
            }

            // Must run before the leaf is read below, since activation changes which page
            // GetLeafPage returns.
            InnerNavigateTo(pageID);
            if (resetRequested)
            {
                PageBase requestedPage = GetLeafPage;
                while (requestedPage != null)
                {
                    // Only the requested page is reset, not its ancestors or descendants; if it is
                    // not on the active chain nothing is reset.
                    if (requestedPage.GetPageID == pageID)
                    {
                        requestedPage.Reset();
                        break;
                    }
                    requestedPage = requestedPage.ParentPage;
                }
            }
            PageBase currentPage = GetLeafPage;
            while (currentPage != null)
            {
                // Every page from leaf to root is notified, including ones that were already
                // active.
                currentPage.PageDidBecomeActive();
                currentPage = currentPage.ParentPage;
            }
            // Captured after activation so the next call compares against the chain actually shown
            // now.
            previousPageContext = this.PageContext;
        }

        /// <summary>
        /// Gets the page ID of the leaf page and of each of its ancestors, going from the leaf towards the root.
        /// </summary>
        public List<PageID> PageContext
        {
            get
            {
                PageBase currentPage = GetLeafPage;
                List<PageID> list = new List<PageID>();
                while (currentPage != null)
                {
                    list.Add(currentPage.GetPageID);
                    currentPage = currentPage.ParentPage;
                }
                return list;
            }
        }
    }
}
