/*
 * Shows text in a topmost popup native window sized to the text, and removes it as soon as the
 * mouse moves over it. ShowToolTip measures the text with EstimateSize, stores the text and the
 * window geometry in the shared _text and cp fields, creates the handle and paints once. WndProc
 * then repaints from those same fields whenever paint messages arrive. Any existing handle is
 * destroyed before a new one is created, so one instance holds at most one window.
 * UpdateLayeredWindow offers a separate drawing path that pushes a per-pixel-alpha bitmap through
 * GDI.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace ComCtrlsNet
{
    public class ToolTipWindow : NativeWindow
    {
        /// <summary>
        /// Geometry and styles of the current popup, written by ShowToolTip and read by WndProc
        /// when repainting; a new value is built on every ShowToolTip.
        /// </summary>
        CreateParams cp;

        protected string _text;

        public ToolTipWindow()
            : base()
        { }

        /// <summary>
        /// Paints the Info background and _text in the menu font over the window's visible clip
        /// bounds, so the point, size and alpha arguments do not affect what is drawn.
        /// </summary>
        protected void UpdateWindow(Point point, Size size, byte alpha)
        {
            
            
            // This screen DC is not used and is released at once.
            IntPtr screenDC = User32.GetDC(IntPtr.Zero);            
            User32.ReleaseDC(IntPtr.Zero, screenDC);

            Graphics g = Graphics.FromHwnd(this.Handle);

            g.FillRectangle(SystemBrushes.Info, Rectangle.Ceiling(g.VisibleClipBounds));

            g.DrawString(_text, SystemInformation.MenuFont, SystemBrushes.WindowText, g.VisibleClipBounds);

            g.Dispose();
        }

         protected void UpdateLayeredWindow(Point point, Size size, byte alpha)
        {
            // The 32bpp ARGB format keeps an alpha channel, which the AlphaFormat setting below
            // tells UpdateLayeredWindow to apply per pixel.
            Bitmap bitmap = new Bitmap(size.Width, size.Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb);

            using (Graphics g = Graphics.FromImage(bitmap))
            {
                Rectangle rcbounds = new Rectangle(0, 0, size.Width, size.Height);

                g.DrawRectangle(new Pen(Brushes.Brown, 2), rcbounds);

                IntPtr screenDC = User32.GetDC(IntPtr.Zero);

                IntPtr memDC = Gdi32.CreateCompatibleDC(screenDC);

                IntPtr hBitmap = bitmap.GetHbitmap(Color.FromArgb(0));

                IntPtr old = Gdi32.SelectObject(memDC, hBitmap);

                SIZE S;
                S.cx = size.Width;
                S.cy = size.Height;

                POINT Origin;
                Origin.x = point.X;
                Origin.y = point.Y;

                POINT PointSource;
                PointSource.x = 0;
                PointSource.y = 0;

                BLENDFUNCTION blend = new BLENDFUNCTION();
                blend.BlendOp = 0;//AC_SRC_OVER;
                blend.BlendFlags = 0;
                // The caller's constant alpha scales the whole bitmap on top of its per-pixel
                // alpha, so 255 keeps it as drawn and 0 makes it invisible.
                blend.SourceConstantAlpha = alpha;
                blend.AlphaFormat = 1;//AC_SRC_ALPHA;

                User32.UpdateLayeredWindow(this.Handle, screenDC, ref Origin, ref S, memDC, ref PointSource, 0, ref blend, 2);//ULW_ALPHA);

                // The original object must be selected back before the bitmap and memory DC are
                // deleted, since GDI cannot delete a bitmap that is still selected into a DC.
                Gdi32.SelectObject(memDC, old);

                User32.ReleaseDC(IntPtr.Zero, screenDC);

                Gdi32.DeleteObject(hBitmap);

                Gdi32.DeleteDC(memDC);
            }

            
        }

        protected override void WndProc(ref Message m)
        {
            base.WndProc(ref m);

            // 0x200 is WM_MOUSEMOVE: any mouse movement over the tip closes it, and the return
            // skips the paint handling below because the handle is gone.
            if (m.Msg == 0x200)
            {
                cp.Width -= 1;
                cp.Height -= 1;
                cp.X = Cursor.Position.X;
                cp.Y = Cursor.Position.Y;

                HideToolTip();
                return;
            }

			// WM_PAINT (15) and WM_NCPAINT (0x85) both redraw the text after default processing
			// has already run.
			if (m.Msg == 15)
			{
                UpdateWindow(new Point(cp.X, cp.Y), new Size(cp.Width, cp.Height), 0);
			}
			else
			{
				if (m.Msg == 0x85)
				{
                    UpdateWindow(new Point(cp.X, cp.Y), new Size(cp.Width, cp.Height), 0);
				}
			}
        }

        public SizeF EstimateSize(string text)
        {
            IntPtr dc = User32.GetDC(IntPtr.Zero);

            Graphics g = Graphics.FromHdc(dc);

            SizeF sf = g.MeasureString(text, SystemInformation.MenuFont);

            g.Dispose();
            User32.ReleaseDC(IntPtr.Zero, dc);

            // Ten extra pixels of width leave a margin around the text; for example, a measured 80
            // x 15 becomes 90 x 15.
            sf.Width += 10;

            return sf;
        }

        public void ShowToolTip(Point position, string text)
        {
            // Null or empty text shows nothing and leaves any current tip in place.
            if (text == null || text.Length == 0)
            {
                return;
            }

            if (this.Handle != IntPtr.Zero)
            {
                HideToolTip();
            }

            User32.HideCaret(IntPtr.Zero);

            _text = text;

            cp = new System.Windows.Forms.CreateParams();

            cp.Caption = "NativePopupMenu";

            SizeF sf = EstimateSize(text);

            cp.X = position.X;
            cp.Y = position.Y;
            // The casts truncate toward zero, so a measured height of 15.7 gives a 15-pixel-high
            // window.
            cp.Height = (int)sf.Height;
            cp.Width = (int)sf.Width;
            cp.Parent = IntPtr.Zero;
            // An unparented popup with the topmost and tool-window extended styles stays above
            // other windows and is kept off the taskbar.
            cp.Style = unchecked((int)(WindowStyles.WS_POPUP));
            cp.ExStyle = (int)(WindowExStyles.WS_EX_TOPMOST | WindowExStyles.WS_EX_TOOLWINDOW);
            cp.Style |= (int)WindowStyles.WS_BORDER;
            this.CreateHandle(cp);
            // SW_SHOWNOACTIVATE displays the tip without taking focus from the window the user is
            // working in.
            User32.ShowWindow(this.Handle, (int)(ShowWindowStyles.SW_SHOWNOACTIVATE));

            UpdateWindow(new Point(cp.X, cp.Y), new Size(cp.Width, cp.Height), 0);
        }

        public void HideToolTip()
        {
            // The window is hidden before its handle is destroyed; DestroyHandle resets Handle to
            // zero, which is what ShowToolTip checks.
            User32.ShowWindow(this.Handle, (int)(ShowWindowStyles.SW_HIDE));

            DestroyHandle();
        }
    }
}
