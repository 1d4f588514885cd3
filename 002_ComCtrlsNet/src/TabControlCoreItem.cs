/*
 * Paints one tab as a lined box holding an optional image, then text, in bold while active, and
 * measures the width that content needs. Setting Active, Image or Text repaints the tab and raises
 * PropertyChanged so the owning strip can lay it out again, while ActiveBold only repaints.
 * OnPaint draws displayText; Text resets it to the whole string, and AdjustTextToDisplay shortens
 * it once the tab's width is set.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet
{
    /// <summary>
    /// One tab of a TabControlCoreInternal strip: an image and a text, drawn bold while the tab is
    /// active. A change of its text or image raises PropertyChanged so the strip lays it out again.
    /// </summary>
    public class TabControlCoreItem : Control
    {
        /// <summary>
        /// The width reserves TEXT_MARGIN on both sides of the content, and IMAGE_SPACE between
        /// image and text.
        /// </summary>
        private const int IMAGE_SPACE = 4;
        private const int TEXT_MARGIN = 6;

        private TabControlCoreInternal owner;
        private Image image;
        private bool active;
        private bool activeBold = true;
        /// <summary>
        /// What OnPaint draws; it is either Text or Text cut short with "...".
        /// </summary>
        private string displayText;

        public event EventHandler PropertyChanged;

        public TabControlCoreItem(TabControlCoreInternal owner, Image image, Font font, string text)
        {
            this.owner = owner;
            this.image = image;
            this.Font = font;
            base.Text = text;
            this.displayText = text;
            // Without an owner, an active tab is drawn bold.
            this.activeBold = owner == null || owner.ActiveBold;
            this.SetStyle(ControlStyles.DoubleBuffer, true);
            this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            this.SetStyle(ControlStyles.UserPaint, true);
            // The tab can never take the focus.
            this.SetStyle(ControlStyles.Selectable, false);
        }

        public bool Active
        {
            get { return active; }
            set
            {
                // Only a real change notifies; the active state switches the font, so the strip
                // may need to re-measure the tab.
                if (active != value)
                {
                    active = value;
                    OnPropertyChanged();
                }
            }
        }

        public bool ActiveBold
        {
            get { return activeBold; }
            set
            {
                // Repaints without raising PropertyChanged, so the owner is not told to
                // re-measure.
                activeBold = value;
                Invalidate();
            }
        }

        public Image Image
        {
            get { return image; }
            set
            {
                image = value;
                OnPropertyChanged();
            }
        }

        public override string Text
        {
            get { return base.Text; }
            set
            {
                base.Text = value;
                // Drops any earlier shortening; AdjustTextToDisplay has to run again to fit the
                // new text.
                displayText = value;
                OnPropertyChanged();
            }
        }

        private Font DrawFont
        {
            // Builds a new bold Font from the control's Font on each read.
            get { return (active && activeBold) ? new Font(Font, FontStyle.Bold) : Font; }
        }

        /// <summary>
        /// The size the tab needs to show its image and whole text.
        /// </summary>
        public Size getRequiredItemRect()
        {
            // Example: margins 12, plus a 16-pixel image and 4 spacing (20), plus 50 of text,
            // gives 82; the height stays.
            int width = 2 * TEXT_MARGIN;
            if (image != null)
                width += image.Width + IMAGE_SPACE;
            // DrawFont is used, so an active bold tab asks for the wider bold width.
            width += TextRenderer.MeasureText(Text ?? "", DrawFont).Width;
            return new Size(width, Height);
        }

        /// <summary>
        /// Shortens the shown text with "..." until it fits the tab's present width.
        /// </summary>
        public void AdjustTextToDisplay()
        {
            string text = Text ?? "";
            // Example: Width 100 with a 16-pixel image leaves 100 - 12 - 20 = 68 for the text.
            int room = Width - 2 * TEXT_MARGIN - (image != null ? image.Width + IMAGE_SPACE : 0);
            Font font = DrawFont;
            if (TextRenderer.MeasureText(text, font).Width <= room)
            {
                displayText = text;
                return;
            }
            int length = text.Length;
            // Drops one character at a time until the prefix plus "..." fits; if no prefix fits,
            // nothing is shown.
            while (length > 0 && TextRenderer.MeasureText(text.Substring(0, length) + "...", font).Width > room)
                length--;
            displayText = length > 0 ? text.Substring(0, length) + "..." : "";
        }

        protected virtual void OnPropertyChanged()
        {
            Invalidate();
            // Repaint comes first, then handlers such as the strip's layout run.
            if (PropertyChanged != null)
                PropertyChanged(this, EventArgs.Empty);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            // Width-1 and Height-1 keep the right and bottom lines inside the client area.
            Rectangle r = new Rectangle(0, 0, Width - 1, Height - 1);
            bool bottom = owner != null && owner.tabsPosition == TabsPositionType.Bottom;
            // The active tab takes the window colour, the others BackColor.
            using (Brush back = new SolidBrush(active ? SystemColors.Window : BackColor))
                g.FillRectangle(back, r);
            using (Pen pen = new Pen(SystemColors.ControlDark))
            {
                g.DrawLine(pen, r.Left, r.Top, r.Left, r.Bottom);
                g.DrawLine(pen, r.Right, r.Top, r.Right, r.Bottom);
                // Bottom tabs get a line along their bottom edge, top tabs along their top; the
                // opposite edge is left unlined.
                if (bottom)
                    g.DrawLine(pen, r.Left, r.Bottom, r.Right, r.Bottom);
                else
                    g.DrawLine(pen, r.Left, r.Top, r.Right, r.Top);
            }
            int x = TEXT_MARGIN;
            if (image != null)
            {
                // The image keeps its own size and is centred vertically.
                g.DrawImage(image, x, (Height - image.Height) / 2, image.Width, image.Height);
                x += image.Width + IMAGE_SPACE;
            }
            // The text starts after the image; NoPrefix shows '&' as it is, not as a mnemonic.
            TextRenderer.DrawText(g, displayText ?? "", DrawFont, new Rectangle(x, 0, Width - x, Height),
                ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.NoPrefix);
        }
    }
}
