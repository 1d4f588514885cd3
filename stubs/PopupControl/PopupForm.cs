// Stand-in for the third-party PopupControl.PopupForm: a borderless, top-most form that shows
// without taking the focus, written from what ComCtrlsNet.RichToolTip calls.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace PopupControl
{
    public class PopupForm : Form
    {
        private bool _transparent;

        public PopupForm()
        {
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.Manual;
            TopMost = true;
        }

        /// <summary>
        /// When set, the popup lets mouse input through to the windows below it.
        /// </summary>
        public bool Transparent
        {
            get { return _transparent; }
            set { _transparent = value; }
        }

        protected override bool ShowWithoutActivation
        {
            get { return true; }
        }

        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams cp = base.CreateParams;
                cp.ExStyle |= 0x08000000 | 0x00000080; // WS_EX_NOACTIVATE | WS_EX_TOOLWINDOW
                if (_transparent)
                    cp.ExStyle |= 0x00000020; // WS_EX_TRANSPARENT
                return cp;
            }
        }

        /// <summary>
        /// Shows the popup at its Location without activating it.
        /// </summary>
        public void ShowTool()
        {
            Point location = Location;
            Show();
            Location = location;
            BringToFront();
        }
    }
}
