/*
 * A clickable label for one step. It shows a one-based number before its title, swaps its image
 * and bold weight when activated or deactivated, and on a click raises StepClick with the
 * zero-based index it was built with. It starts deactivated.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace TorvaZa.SolviTo.FTAManager.View
{
    /// <summary>
    /// One step of a StepControl's step bar: its image and title, bold while active. A click
    /// raises StepClick with the step's index.
    /// </summary>
    public class StepButton : Label
    {
        private int index;
        private Image imageActive;
        private Image imageInactive;

        public event EventHandler<StepEventArgs> StepClick;

        public StepButton(int index, string text, Image imageActive, Image imageInactive)
        {
            this.index = index;
            this.imageActive = imageActive;
            this.imageInactive = imageInactive;
            // The shown number is one-based: index 0 with the title "Setup" reads "1. Setup".
            this.Text = string.Format("{0}. {1}", index + 1, text);
            this.AutoSize = true;
            this.ImageAlign = ContentAlignment.MiddleLeft;
            this.TextAlign = ContentAlignment.MiddleRight;
            this.Padding = new Padding(4);
            this.Cursor = Cursors.Hand;
            Deactivate();
        }

        public void Activate()
        {
            this.Image = imageActive;
            // A new Font is built from the current one, and only the style changes, so the family
            // and size carry over between activating and deactivating.
            this.Font = new Font(this.Font, FontStyle.Bold);
        }

        public void Deactivate()
        {
            this.Image = imageInactive;
            this.Font = new Font(this.Font, FontStyle.Regular);
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            // StepClick is raised after the base class has handled the click.
            if (StepClick != null)
            {
                StepClick(this, new StepEventArgs(index));
            }
        }
    }
}
