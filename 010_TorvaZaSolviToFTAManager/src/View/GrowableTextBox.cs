/*
 * Makes a borderless, multi-line, word-wrapped text box set its own height to fit its text,
 * measuring again whenever the text or the size changes.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace TorvaZa.SolviTo.FTAManager.View
{
    /// <summary>
    /// A multi-line, word-wrapped text box whose height follows its text.
    /// </summary>
    public class GrowableTextBox : TextBox
    {
        public GrowableTextBox()
        {
            this.Multiline = true;
            this.WordWrap = true;
            this.BorderStyle = BorderStyle.None;
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            Grow();
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            Grow();
        }

        private void Grow()
        {
            // Until the box has a width there is nothing to wrap against, so no height is
            // computed.
            if (this.Width <= 0)
            {
                return;
            }
            // The appended newline adds one extra line of height below the text, and the fixed
            // width with unbounded height lets WordBreak wrap the text at the box's width.
            Size needed = TextRenderer.MeasureText(this.Text + "\n", this.Font, new Size(this.Width, int.MaxValue), TextFormatFlags.WordBreak | TextFormatFlags.TextBoxControl);
            // Setting Height raises OnSizeChanged and calls Grow again, and this check stops that
            // second pass from changing anything.
            if (needed.Height != this.Height)
            {
                this.Height = needed.Height;
            }
        }
    }
}
