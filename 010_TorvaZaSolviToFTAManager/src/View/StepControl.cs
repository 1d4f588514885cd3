/*
 * Wizard container that shows one PageBaseStepper at a time in panelContent, with a row of
 * StepButtons above and Previous/Next buttons below. The steps list, the step buttons and the
 * content pages are kept in parallel at the same index, and activeStep selects the visible one.
 * Next and Previous do not switch pages themselves; they ask actionHandler.OnNavigationRequest for
 * a page ID, while ActivateChildAtIndex performs the switch and keeps the previousPages history.
 * The Next button's enabled state follows the active page's IsNextStepEnabled and is refreshed on
 * the NextStepEnableUpdated notification.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;

using TorvaZa.SolviTo.FTACore;
using TorvaZa.SolviTo.FTAManager.Presenter;

namespace TorvaZa.SolviTo.FTAManager.View
{
    public class StepControl : PageBase
    {
        /// <summary>
        /// Pairs a step button with its page so both are shown or hidden together. Text reads the
        /// page's current title rather than a stored copy.
        /// </summary>
        private class Step
        {
            private StepButton button;
            private PageBaseStepper page;
            private int stepIndex;

            public Step(int stepIndex, string text, StepButton button, PageBaseStepper stepPage)
            {
                this.stepIndex = stepIndex;
                this.button = button;
                this.page = stepPage;
            }

            public string Text
            {
                get { return page.PageNavigationTitle ; }
            }

            public PageBaseStepper Page
            {
                get { return page; }
            }
            public void Deactivate()
            {
                page.Hide();
                button.Deactivate();
            }

            public void Activate()
            {
                page.Show();
                button.Activate();
            }
        }

        /// <summary>
        /// Index i here must match Controls[i] in flowLayoutPanelStepButtons and in panelContent;
        /// SetFutureSteps removes by index from all three.
        /// </summary>
        List<Step> steps = new List<Step>();
        private string resetText;

        /// <summary>
        /// -1 means no step is active yet. AddStep sets it to 0 when the first step arrives.
        /// </summary>
        int activeStep = -1;
        /// <summary>
        /// Pages left by moving forward; the top is where Previous returns to and supplies the
        /// Previous button's text.
        /// </summary>
        Stack<PageBaseStepper> previousPages = new Stack<PageBaseStepper>();

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Panel panelContent;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.Button buttonAux;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel;
        private System.Windows.Forms.Button buttonNext;
        private System.Windows.Forms.Button buttonPrevious;
        private System.Windows.Forms.ImageList imageListActive;
        private System.Windows.Forms.ImageList imageListInactive;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelStepButtons;

        public StepControl()
            : this(null, null, "") // parentPage, actionHandler, resetText
        {
        }
        /// <summary>
        /// resetText is shown on the Next button at the last step. The notification observer hears
        /// every page, so OnNextStepEnableUpdated filters by sender.
        /// </summary>
        public StepControl(PageBase parentPage, TorvaZa.SolviTo.FTAManager.Presenter.IUserActionHandler actionHandler, string resetText)
            : base(parentPage, actionHandler)
        {
            InitializeComponent();
            this.resetText = resetText;
            NotificationCenter.AddObserver(new NotificationHandler(OnNextStepEnableUpdated), "NextStepEnableUpdated");
        }

        public void ClearHistory()
        {
            previousPages.Clear();
            buttonPrevious.Hide();
        }

        /// <summary>
        /// Only the active page may change the Next button. A hidden step raising the notification
        /// is ignored, as is a sender that is not a PageBaseStepper.
        /// </summary>
        private void OnNextStepEnableUpdated(object sender, NotificationEventArgs e)
        {
            if (activeStep < 0) return;

            PageBaseStepper page = sender as PageBaseStepper;

            if (page == null) return;

            if (page != steps[activeStep].Page) return;

            UpdateNextButtonState();
        }

        private void UpdateNextButtonState()
        {
            if (activeStep < 0) return;

            buttonNext.Enabled = steps[activeStep].Page.IsNextStepEnabled;
        }
        /// <summary>
        /// The step's index picks its images from the two image lists; past their count the image
        /// is null. When the new step directly follows the active one, the Next text switches from
        /// resetText to its title. For example, with activeStep 0, adding a second step gives Count
        /// 2, and 2 - 2 == 0.
        /// </summary>
        public void AddStep(PageBaseStepper page)
        {
            SuspendLayout();

            string text = page.PageNavigationTitle;
            int index = steps.Count;
            Image imageActive = null;
            if (imageListActive != null && imageListActive.Images.Count > index) 
            {
                imageActive = imageListActive.Images[index];
            }
            Image imageInactive = null;
            if (imageListInactive != null && imageListInactive.Images.Count > index)
            {
                imageInactive = imageListInactive.Images[index];
            }
            StepButton stepButton = new StepButton(index, text, imageActive, imageInactive);
            stepButton.StepClick += new EventHandler<StepEventArgs>(OnStepButtonClick);
            Step step = new Step(steps.Count, text, stepButton, page);
            steps.Add(step);

            flowLayoutPanelStepButtons.Controls.Add(stepButton);
            panelContent.Controls.Add(page);
            page.Dock = DockStyle.Fill;

            if (1 == steps.Count)
            {
                ActivateChildAtIndex(0);
            }

            if (steps.Count - 2 == activeStep)
            {
                SetNextButtonText(text);
            }
            ResumeLayout();
        }

        /// <summary>
        /// Drops every step after the active one, then appends pages. The loop runs from the end so
        /// earlier indices stay valid while removing. For example, with 4 steps and activeStep 1,
        /// it removes 3 then 2. Removed pages are disposed and their buttons unhooked. Removing
        /// with a new delegate works because delegate equality compares target and method.
        /// </summary>
        public void SetFutureSteps(params PageBaseStepper[] pages)
        {
            flowLayoutPanelStepButtons.SuspendLayout();
            
            for (int i = steps.Count - 1; i >= 0 && i > activeStep; i--)
            {
                StepButton button = flowLayoutPanelStepButtons.Controls[i] as StepButton;
                if (button != null)
                {
                    button.StepClick -= new EventHandler<StepEventArgs>(OnStepButtonClick);
                }
                steps.RemoveAt(i);
                flowLayoutPanelStepButtons.Controls.RemoveAt(i);
                Control c = panelContent.Controls[i];
                panelContent.Controls.RemoveAt(i);
                if (c != null)
                {
                    c.Dispose();
                }
            }

            foreach (PageBaseStepper page in pages)
            {
                AddStep(page);
            }

            flowLayoutPanelStepButtons.ResumeLayout();
        }

        private void SetNextButtonText(string text)
        {
            buttonNext.Text = string.Format(Strings.NextButtonFormat, text);
        }

        private void SetPreviousButtonText(string text)
        {
            buttonPrevious.Text = string.Format(Strings.PreviousButtonFormat, text);
        }


        /// <summary>
        /// Only clicks on the immediately adjacent steps navigate, and they go through the same
        /// guards as the Previous/Next buttons. Clicks on other steps do nothing.
        /// </summary>
        private void OnStepButtonClick(object sender, StepEventArgs e)
        {
            if (e.StepIndex == activeStep - 1)
            {
                OnPreviousClick(sender, e);
            }
            if (e.StepIndex == activeStep + 1)
            {
                OnNextClick(sender, e);
            }
        }
        /// <summary>
        /// The active page can veto leaving through NavigateToNextPageApproved. On the last step,
        /// Next wraps to step 0, which matches the resetText label.
        /// </summary>
        private void OnNextClick(object sender, EventArgs e)
        {
            if (!buttonNext.Enabled) return;
            if (!steps[activeStep].Page.NavigateToNextPageApproved())
            {
                return;
            }
            PageBaseStepper nextPage;
            if (activeStep + 1 >= steps.Count)
            {
                nextPage = steps[0].Page;
            }
            else
            {
                nextPage = steps[activeStep + 1].Page;
            }
            if (nextPage == null)
            {
                Tracer.TraceCritical("StepControl.OnNextClick encountered a null page.");
                return;
            }

            actionHandler.OnNavigationRequest(nextPage.GetPageID);
            nextPage.Focus();
        }

        /// <summary>
        /// The popped page is not pushed again, because ActivateChildAtIndex pushes only when
        /// moving forward. If the request switched pages synchronously, activeStep already names
        /// the earlier page that receives focus.
        /// </summary>
        private void OnPreviousClick(object sender, EventArgs e)
        {
            if (!buttonPrevious.Enabled) return;
            if (previousPages.Count < 1) return;
            actionHandler.OnNavigationRequest(previousPages.Pop().GetPageID);
            steps[activeStep].Page.Focus();
        }

        private void OnAuxClick(object sender, EventArgs e)
        {

        }

        public override void Reset()
        {
            ActivateChildAtIndex(0);
        }

        /// <summary>
        /// Before any activation, Math.Max maps activeStep -1 to step 0.
        /// </summary>
        public override PageBase GetLeafPage
        {
            get
            {
                return steps[Math.Max(activeStep, 0)].Page.GetLeafPage;
            }
        }

        /// <summary>
        /// Clamps the index into range; with 3 steps, 5 becomes 2 and -3 becomes 0. Reselecting the
        /// active step changes nothing. Going to step 0 clears the history. A forward move, even
        /// one skipping steps, pushes only the page being left.
        /// </summary>
        public override void ActivateChildAtIndex(int index)
        {
            if (steps.Count < 1) return;

            if (index >= steps.Count)
            {
                index = steps.Count - 1;
            }

            if (index < 0)
            {
                index = 0;
            }
            if (index == activeStep) return;

            if (index == 0)
            {
                previousPages.Clear();
            }
            if (activeStep >= 0)
            {
                steps[activeStep].Deactivate();

                if (index > activeStep)
                {
                    previousPages.Push(steps[activeStep].Page);
                }
                
            }
            if (index >= 0)
            {
                steps[index].Activate();
            }
            activeStep = index;

            if (previousPages.Count > 0)
            {
                buttonPrevious.Show();
                SetPreviousButtonText(previousPages.Peek().PageNavigationTitle);
            }
            else
            {
                buttonPrevious.Hide();
            }


            // On the last step the Next button shows resetText instead of a step title.
            if (activeStep + 1 == steps.Count)
            {
                buttonNext.Text = resetText;
            }
            else
            {
                SetNextButtonText(steps[activeStep + 1].Text);
            }
            UpdateNextButtonState();
        }

        /// <summary>
        /// With 3 steps, activeStep 2 gives resetText and activeStep 0 gives step 1's title. With
        /// no steps, both values are -1, so resetText is returned.
        /// </summary>
        public string NextPageNavigationTitle
        {
            get
            {
                int nextStep = steps.Count - 1;
                if (activeStep > nextStep) return string.Empty;

                if (activeStep == nextStep)
                {
                    return resetText;
                }
                else
                {
                    return steps[activeStep + 1].Page.PageNavigationTitle;
                }
            }
        }

        /// <summary>
        /// Null when there is no history, for example on step 0.
        /// </summary>
        public string PrevPageNavigationTitle
        {
            get
            {
                if (previousPages.Count > 0)
                {
                    return previousPages.Peek().PageNavigationTitle;
                }

                return null;
            }

        }


        /// <summary>
        /// A new list is built on each call, in step order, so callers cannot alter steps through
        /// it.
        /// </summary>
        public override IList<PageBase> ChildPages
        {
            get 
            {
                List<PageBase> pages = new List<PageBase>();

                steps.ForEach(step => { pages.Add(step.Page); });

                return pages;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Each image list holds eight images, so only the first eight steps added get button
        /// images.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StepControl));
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.panelContent = new System.Windows.Forms.Panel();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.buttonAux = new System.Windows.Forms.Button();
            this.flowLayoutPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.buttonNext = new System.Windows.Forms.Button();
            this.buttonPrevious = new System.Windows.Forms.Button();
            this.flowLayoutPanelStepButtons = new System.Windows.Forms.FlowLayoutPanel();
            this.imageListActive = new System.Windows.Forms.ImageList(this.components);
            this.imageListInactive = new System.Windows.Forms.ImageList(this.components);
            this.tableLayoutPanel1.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.flowLayoutPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.panelContent, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.tableLayoutPanel2, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.flowLayoutPanelStepButtons, 0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // panelContent
            // 
            resources.ApplyResources(this.panelContent, "panelContent");
            this.panelContent.Name = "panelContent";
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.buttonAux, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.flowLayoutPanel, 1, 0);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // buttonAux
            // 
            resources.ApplyResources(this.buttonAux, "buttonAux");
            this.buttonAux.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.buttonAux.Name = "buttonAux";
            this.buttonAux.UseVisualStyleBackColor = false;
            this.buttonAux.Click += new System.EventHandler(this.OnAuxClick);
            // 
            // flowLayoutPanel
            // 
            this.flowLayoutPanel.Controls.Add(this.buttonNext);
            this.flowLayoutPanel.Controls.Add(this.buttonPrevious);
            resources.ApplyResources(this.flowLayoutPanel, "flowLayoutPanel");
            this.flowLayoutPanel.Name = "flowLayoutPanel";
            // 
            // buttonNext
            // 
            resources.ApplyResources(this.buttonNext, "buttonNext");
            this.buttonNext.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.buttonNext.Name = "buttonNext";
            this.buttonNext.UseVisualStyleBackColor = false;
            this.buttonNext.Click += new System.EventHandler(this.OnNextClick);
            // 
            // buttonPrevious
            // 
            resources.ApplyResources(this.buttonPrevious, "buttonPrevious");
            this.buttonPrevious.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.buttonPrevious.Name = "buttonPrevious";
            this.buttonPrevious.UseVisualStyleBackColor = false;
            this.buttonPrevious.Click += new System.EventHandler(this.OnPreviousClick);
            // 
            // flowLayoutPanelStepButtons
            // 
            resources.ApplyResources(this.flowLayoutPanelStepButtons, "flowLayoutPanelStepButtons");
            this.flowLayoutPanelStepButtons.MinimumSize = new System.Drawing.Size(0, 37);
            this.flowLayoutPanelStepButtons.Name = "flowLayoutPanelStepButtons";
            // 
            // imageListActive
            // 
            this.imageListActive.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListActive.ImageStream")));
            this.imageListActive.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListActive.Images.SetKeyName(0, "active1.png");
            this.imageListActive.Images.SetKeyName(1, "active2.png");
            this.imageListActive.Images.SetKeyName(2, "active3.png");
            this.imageListActive.Images.SetKeyName(3, "active4.png");
            this.imageListActive.Images.SetKeyName(4, "active5.png");
            this.imageListActive.Images.SetKeyName(5, "active6.png");
            this.imageListActive.Images.SetKeyName(6, "active7.png");
            this.imageListActive.Images.SetKeyName(7, "active8.png");
            // 
            // imageListInactive
            // 
            this.imageListInactive.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListInactive.ImageStream")));
            this.imageListInactive.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListInactive.Images.SetKeyName(0, "inactive1.png");
            this.imageListInactive.Images.SetKeyName(1, "inactive2.png");
            this.imageListInactive.Images.SetKeyName(2, "inactive3.png");
            this.imageListInactive.Images.SetKeyName(3, "inactive4.png");
            this.imageListInactive.Images.SetKeyName(4, "inactive5.png");
            this.imageListInactive.Images.SetKeyName(5, "inactive6.png");
            this.imageListInactive.Images.SetKeyName(6, "inactive7.png");
            this.imageListInactive.Images.SetKeyName(7, "inactive8.png");
            // 
            // StepControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "StepControl";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.flowLayoutPanel.ResumeLayout(false);
            this.flowLayoutPanel.PerformLayout();
            this.ResumeLayout(false);
        }

    }
}
