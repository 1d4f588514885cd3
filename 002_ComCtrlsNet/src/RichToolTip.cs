/*
 * Shows rich-text (RTF) tooltips in a popup form for registered controls. A nested manager
 * installs an application-wide message filter and reacts to mouse moves. It finds the registered
 * control under the cursor, loads that control's RTF into the embedded rich text box, places the
 * popup below the cursor and starts a show-delay timer, which then starts a hide timer. A nested
 * RichTextBox subclass reports the size its content needs, and SetBoundsCore uses that size to fit
 * the popup, wrapping text once it exceeds the maximum width. Show displays given text at a point
 * and stops the filter until SetTooltipRichText hooks it again.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Drawing;
using PopupControl;

namespace ComCtrlsNet
{
    public class RichToolTip: PopupControl.PopupForm
    {
        /// <summary>
        /// Gets mouse moves for the whole application through PreFilterMessage and drives the
        /// parent popup with three one-shot timers; the filter never consumes a message.
        /// </summary>
        class RichToolTipManager : IMessageFilter , IDisposable
        {
            public Timer m_hideT;
            public Timer m_showT;
            public Timer m_reshowT;
            /// <summary>
            /// Milliseconds: index 0 is the show delay (500), index 1 the reshow delay (500/5 =
            /// 100) and index 2 how long a shown tip stays up (500*10 = 5000).
            /// </summary>
            public int[] m_delayTimes;
            public Dictionary<Control, string> m_controls;
            public Control m_activeCtrl;

            private RichToolTip m_parent;           
            /// <summary>
            /// Keeps the filter from being added twice or removed when it was never added.
            /// </summary>
            private bool m_receiving;


            public RichToolTipManager(RichToolTip parent)
            {
                m_parent = parent;
                m_controls = new Dictionary<Control, string>();
                m_delayTimes = new int[4];
                m_delayTimes[0] = 500;
                m_delayTimes[1] = m_delayTimes[0]/5;
                m_delayTimes[2] = m_delayTimes[0]*10;
                m_delayTimes[3] = m_delayTimes[0];
                HookMessages();
                
                m_hideT = new Timer();
                m_showT = new Timer();
                m_reshowT = new Timer();
                m_hideT.Interval = m_delayTimes[2];
                m_hideT.Enabled = false;
                m_hideT.Tick += HideT_Tick;
                m_showT.Interval = m_delayTimes[0];
                m_showT.Enabled = false;
                m_showT.Tick += ShowT_Tick;
                m_reshowT.Interval = m_delayTimes[1];
                m_reshowT.Enabled = false;
                m_reshowT.Tick += ReshowT_Tick;
            }

            public void HookMessages()
            {
                if (!m_receiving)
                {
                    m_receiving = true;
                    Application.AddMessageFilter(this);
                }
            }

            public void UnhookMessages()
            {
                if (m_receiving)
                {
                    m_receiving = false;
                    Application.RemoveMessageFilter(this);
                }
            }

            /// <summary>
            /// Fires once: it disables itself in finally so the tip is hidden only once per show.
            /// </summary>
            void HideT_Tick(object sender, EventArgs e)
            {
                try
                {
                    if (m_parent.Visible) m_parent.Hide();
                }
                finally
                {
                    m_hideT.Enabled = false;
                }
            }

            /// <summary>
            /// Runs once after the show delay and re-checks that the cursor is still over the
            /// active control; only a tip that actually became visible starts the hide countdown.
            /// </summary>
            void ShowT_Tick(object sender, EventArgs e)
            {
                try
                {
                    if (m_activeCtrl.ClientRectangle.Contains(m_activeCtrl.PointToClient(Cursor.Position)))
                    {
                        if (!m_parent.Visible) m_parent.ShowTool();
                        if (m_parent.Visible) m_hideT.Enabled = true;
                    }
                    else
                    {
                        if (m_parent.Visible) m_parent.Hide();
                    }
                }
                finally
                {
                    m_showT.Enabled = false;
                }
            }

            void ReshowT_Tick(object sender, EventArgs e)
            {
                ShowT_Tick(sender, e);
            }

            /// <summary>
            /// Mouse coordinates are signed 16-bit halves of lParam; e.g. 0xFFFE0010 gives y = -2
            /// and x = 16, so positions left of or above the window stay negative.
            /// </summary>
            private int SignedHIWORD(int n)
            {
                return (short) ((n >> 16) & 0xFFFF);
            }

            private int SignedLOWORD(int n)
            {
                return (short) (n & 0xFFFF);
            }

            /// <summary>
            /// Draws the cursor onto a new transparent bitmap and returns the bounding box of the
            /// pixels it changed; e.g. drawn pixels spanning x 0..11 and y 0..18 give 12x19. If no
            /// pixel changes, the result is 1 minus the cursor size in each direction.
            /// </summary>
            private Size GetCursorSize(Cursor c)
            {
                int minx;
                int miny;
                int maxx;
                int maxy;
                Color bkcolor;
                Bitmap bitmap;
                Graphics gr;
                int x;
                int y;

                minx = c.Size.Width;
                miny = c.Size.Height;
                maxx = 0;
                maxy = 0;
                bkcolor = Color.FromArgb(0);

                bitmap = new Bitmap(c.Size.Width , c.Size.Height);
                try
                {
                    gr = Graphics.FromImage(bitmap);
                    try
                    {
                        c.Draw(gr, new Rectangle(0, 0, c.Size.Width, c.Size.Height));
                        for (x = 0; x < c.Size.Width; x ++)
                        {
                            for (y = 0; y < c.Size.Height; y ++)
                            {
                                if (bitmap.GetPixel(x, y) != bkcolor)
                                {
                                    minx = Math.Min(minx, x);
                                    miny = Math.Min(miny, y);
                                    maxx = Math.Max(maxx, x);
                                    maxy = Math.Max(maxy, y);
                                }
                            }
                        }
                    }
                    finally
                    {
                        if (gr != null) ((IDisposable) (gr)).Dispose();
                    }
                }
                finally
                {
                    if (bitmap != null) ((IDisposable) (bitmap)).Dispose();
                }

                return new Size(maxx + 1 - minx, maxy + 1 - miny);
            }

            /// <summary>
            /// lParam is relative to the window that received the message, which may be any child,
            /// so the point is mapped to screen coordinates first; the first registered control, in
            /// dictionary order, whose client area contains it becomes active.
            /// </summary>
            protected virtual void WmMouseMove(Message msg)
            {
                POINT p = new POINT();
                p.x = SignedLOWORD((int) msg.LParam);
                p.y = SignedHIWORD((int) msg.LParam);

                User32.MapWindowPoints(msg.HWnd, IntPtr.Zero, ref p, 1);
                Point screenPt = new Point(p.x, p.y);

                Boolean found = false;
                foreach (Control ctrl in m_controls.Keys)
                {
                    if (ctrl.ClientRectangle.Contains(ctrl.PointToClient(screenPt)))
                    {
                        m_activeCtrl = ctrl;

                        // The RichTextBox rewrites RTF when it is assigned, so the read-back form
                        // is stored; later moves then compare equal and skip reloading and
                        // repositioning.
                        if (m_parent.m_rtb.Rtf != m_controls[ctrl])
                        {
                            m_parent.m_rtb.Rtf = m_controls[ctrl];
                            m_controls[ctrl] = m_parent.m_rtb.Rtf;

                            // Offsets the popup by the visible height of the current cursor so the
                            // tip appears just below the pointer and not under it.
                            m_parent.Location = new Point(screenPt.X, screenPt.Y + GetCursorSize(Cursor.Current).Height);
                        }

                        if (!m_parent.Visible)
                        {
                            m_parent.Location = new Point(screenPt.X, screenPt.Y + GetCursorSize(Cursor.Current).Height);
                            m_showT.Enabled = true;
                        }
                        found = true;
                        break;
                    }
                }
                // A cursor outside every registered control hides the tip at once, without waiting
                // for a timer.
                if (!found)
                {
                    m_parent.Hide();
                }
            }


            /// <summary>
            /// Only 512 (WM_MOUSEMOVE) is acted on; button messages fall through. Exceptions are
            /// swallowed so they never reach the message loop, and returning false lets every
            /// message go on to its window.
            /// </summary>
            public bool PreFilterMessage(ref Message m)
            {
                try
                {
                    switch (m.Msg)
                    {
                        case 512:
                            { //WM_MOUSEMOVE
                                WmMouseMove(m);
                                break;
                            }
                        case 513:
                        //WM_LBUTTONDOWN
                        case 514:
                        //WM_LBUTTONUP
                        case 515:
                        //WM_LBUTTONDBLCLK
                        case 516:
                        //WM_RBUTTONDOWN
                        case 517:
                        //WM_RBUTTONUP
                        case 518:
                        //WM_RBUTTONDBLCLK
                        case 519:
                        //WM_MBUTTONDOWN
                        case 520:
                        //WM_MBUTTONUP 
                        default:
                            {
                                break;
                            }
                    }
                }
                catch (Exception)
                {
                }
                return false;
            }

            /// <summary>
            /// Unhooking first stops further mouse moves from reaching the cleared dictionary.
            /// </summary>
            public void Dispose()
            {
                UnhookMessages();
                m_controls.Clear();
                m_activeCtrl = null;
            }
        }


        /// <summary>
        /// Rich text box that measures its own content by asking for EN_REQUESTRESIZE and recording
        /// the rectangle from ContentsResized.
        /// </summary>
        class RichTextBoxEx : System.Windows.Forms.RichTextBox
        {
            private bool m_widthFixed;
            private Size m_reqSize;

            public Size RequestedSize
            {
                get
                {
                    return m_reqSize;
                }
            }

            public void RequestSize()
            {
                RequestSize(false);
            }

            /// <summary>
            /// The scroll style is read only when the handle is created, so changing the mode
            /// recreates the handle. The synchronous EM_REQUESTRESIZE then makes the control raise
            /// ContentsResized, which updates RequestedSize before this returns.
            /// </summary>
            public void RequestSize(bool widthFixed)
            {
                if (m_widthFixed != widthFixed)
                {
                    m_widthFixed = widthFixed;
                    this.RecreateHandle();
                }

                const Int32 EM_REQUESTRESIZE = 1089;
                User32.SendMessage(this.Handle, EM_REQUESTRESIZE, 0, 0);
            }

            protected override void OnContentsResized(ContentsResizedEventArgs e)
            {
                m_reqSize = e.NewRectangle.Size;
                base.OnContentsResized(e);
            }

            protected override CreateParams CreateParams
            {
                get
                {
                    CreateParams cp = base.CreateParams;
                    // Auto-horizontal-scroll keeps each line unwrapped, giving the natural width;
                    // auto-vertical-scroll at a fixed width wraps lines, so the reported height
                    // grows instead.
                    cp.Style |= (m_widthFixed ? 0x40 : 0x80); // ES_AUTOVSCROLL : ES_AUTOHSCROLL
                    return cp;
                }
            }

            /// <summary>
            /// Answering hit tests with -1 (HTTRANSPARENT) lets the mouse pass through the tip to
            /// the window underneath, so the tip never takes clicks.
            /// </summary>
            protected override void WndProc(ref Message m)
            {
                const Int32 WM_NCHITTEST = 0x0084;

                switch (m.Msg)
                {
                    case WM_NCHITTEST:
                        m.Result = new System.IntPtr(-1);
                        return;
                }

                base.WndProc(ref m);
            }
        }



        private RichToolTipManager m_manager;
        private RichTextBoxEx m_rtb;
        /// <summary>
        /// Pixel width beyond which the content is wrapped instead of widening the popup.
        /// </summary>
        private int m_maxWidth;

        /// <summary>
        /// Not selectable so showing the tip does not take focus; the manager is created first and
        /// starts filtering messages immediately.
        /// </summary>
        public RichToolTip(int maxWidth) : base()
        {
            this.SetStyle(ControlStyles.Selectable, false);
            m_maxWidth = maxWidth;
            m_manager = new RichToolTipManager(this);
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            m_rtb = new RichTextBoxEx();
            this.SuspendLayout();
            //m_rtb
            this.m_rtb.BackColor = System.Drawing.SystemColors.Info;
            this.m_rtb.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.m_rtb.Cursor = System.Windows.Forms.Cursors.Default;
            this.m_rtb.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_rtb.ForeColor = System.Drawing.SystemColors.InfoText;
            this.m_rtb.Location = new System.Drawing.Point(1, 1);
            this.m_rtb.Name = "m_rtb";
            this.m_rtb.ReadOnly = true;
            this.m_rtb.WordWrap = true;
            this.m_rtb.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None;
            this.m_rtb.Size = new System.Drawing.Size(290, 269);
            this.m_rtb.TabIndex = 0;
            this.m_rtb.Text = "";
            //RichToolTip
            this.ClientSize = new System.Drawing.Size(292, 271);
            this.Transparent = true;
            this.Controls.Add(this.m_rtb);
            this.Name = "RichToolTip";
            this.ResumeLayout(false);
        }
        
        /// <summary>
        /// Disposing the manager removes its application-wide message filter.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                m_manager.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Unhooks the filter so mouse moves over registered controls do not replace or hide this
        /// text; the next SetTooltip or SetTooltipRichText call hooks it again.
        /// </summary>
        public void Show(Point pt, string rtf)
        {
            m_manager.UnhookMessages();

            m_rtb.Clear();
            m_rtb.Rtf = rtf;
            Location = pt;
            RefreshSize();
            ShowTool();
        }

        /// <summary>
        /// Wraps the caption in a minimal RTF group, e.g. "Save" becomes {\rtf Save}; backslashes
        /// or braces in the caption are read as RTF.
        /// </summary>
        public void SetTooltip(Control ctrl, string caption)
        {
            SetTooltipRichText(ctrl, "{\\rtf " + caption + "}");
        }

        /// <summary>
        /// Null unregisters an existing control, an empty string leaves its text unchanged, and an
        /// unknown control is added even with null. Each call re-hooks the filter, undoing Show's
        /// unhook.
        /// </summary>
        public void SetTooltipRichText(Control ctrl, string richText)
        {
            if (m_manager.m_controls.ContainsKey(ctrl))
            {
                if (richText == null)
                {
                    m_manager.m_controls.Remove(ctrl);
                }
                if (!(string.IsNullOrEmpty(richText)) && m_manager.m_controls[ctrl] != richText)
                {
                    m_manager.m_controls[ctrl] = richText;
                }
            }
            else
            {
                m_manager.m_controls.Add(ctrl, richText);
            }
            m_manager.HookMessages();
        }

        /// <summary>
        /// Returns null for an unregistered control; after the first hover the stored text is the
        /// control's rewritten RTF, not necessarily the string passed in.
        /// </summary>
        public string GetTooltip(Control ctrl)
        {
            if (m_manager.m_controls.ContainsKey(ctrl))
            {
                return m_manager.m_controls[ctrl];
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Passes the current bounds so the override recomputes width and height from the content.
        /// </summary>
        protected void RefreshSize()
        {
            SetBoundsCore(Left, Top, Width, Height, BoundsSpecified.Size);
        }


        /// <summary>
        /// All size changes come here, and the width and height passed in are replaced by the
        /// content's size. The unwrapped width is measured first; past the limit, the popup is set
        /// to m_maxWidth so the docked box wraps at that width, and the wrapped size is measured
        /// again. E.g. a limit of 300 and 450-pixel text yields a width of the wrapped text plus 1.
        /// </summary>
        protected override void SetBoundsCore(int x, int y, int width, int height, System.Windows.Forms.BoundsSpecified specified)
        {
            // Calling the unwrapped mode here switches the box back from fixed width after an
            // earlier wrapped measurement.
            m_rtb.RequestSize();

            int w;
            int h;

            w = m_rtb.RequestedSize.Width + 1;

            if (w > m_maxWidth)
            {
                base.SetBoundsCore(x, y, m_maxWidth, height, specified);
                m_rtb.RequestSize(true);
                w = m_rtb.RequestedSize.Width + 1;
            }

            // Height gets 3 extra pixels, width 1, on top of the reported content size.
            h = m_rtb.RequestedSize.Height + 3;

            base.SetBoundsCore(x, y, w, h, specified);
        }
    }
}
