using TorvaZa.SolviTo.FTACore;
using TorvaZa.SolviTo.FTAManager.Presenter;

namespace TorvaZa.SolviTo.FTAManager.View
{
    public class PageBaseStepper : PageBase
    {
        private StepControl          stepper = null;

        /// <summary>
        /// With no parent, stepper is always null, so this page cannot reach step history or
        /// navigation titles.
        /// </summary>
        public PageBaseStepper()
            : this(null, null)
        {
        }

        public PageBaseStepper(PageBase parentPage, IUserActionHandler actionHandler)
            : base(parentPage, actionHandler)
        {
            // The parent must be a StepControl; otherwise stepper stays null and every stepper
            // member quietly does nothing or returns an empty string.
            stepper = ParentPage as StepControl;
            if (stepper == null)
            {
                Tracer.TraceCritical("Parent of PageBaseStepper-derived page should be derived from StepControl, but isn't");
            }
        }

        /// <summary>
        /// Does nothing when the page has no StepControl parent.
        /// </summary>
        protected void ClearHistory()
        {
            if (stepper == null)
            {
                return;
            }
            stepper.ClearHistory();
        }

        // NextPageNavigationTitle & PrevPageNavigationTitle
        // ---------------------------------------------------
        // Title that appears next to the Next/Previous buttons to tell the user
        // what step comes next (or before).
        protected string NextPageNavigationTitle
        {
            get
            {
                if (stepper == null)
                {
                    return string.Empty;
                }
                return stepper.NextPageNavigationTitle;
            }
        }

        protected string PrevPageNavigationTitle
        {
            get
            {
                if (stepper == null)
                {
                    return string.Empty;
                }
                return stepper.PrevPageNavigationTitle;
            }
        }

        // IsNextStepEnabled property
        // ------------------------------
        // whether the next step hyperlink is enabled (ie. whether user has entered information
        // they can proceed with.)
        public virtual bool IsNextStepEnabled
        {
            get
            {
                // Defaults to enabled; derived pages override this to block the next step until
                // input is complete.
                return true;
            }
        }

        // NavigateToNextPageApproved()
        // -------------------------------
        // Enable derived classes to perform validation on registration data / other conditions
        // which can prevent user from proceeding, even if they activated (ok'ed/finished)
        // the current step.
        public virtual bool NavigateToNextPageApproved()
        {
            // Defaults to approving navigation; derived pages return false to keep the user on
            // this step.
            return true;
        }
    }
}
