/*
 * TabControl subclass that lets the native control handle WM_PAINT and WM_ERASEBKGND first, then
 * calls OnPaint and OnPaintBackground so drawing code can paint on top. It also sends TCM_SETITEM
 * to set a tab's text and image, and TCM_HITTEST to find the tab under a point.
 */
namespace ComCtrlsNet
{
	using System;
	using System.Drawing;
	using System.Runtime.InteropServices;
	using System.Windows.Forms;
	using System.ComponentModel;

	/// <summary>
	/// Summary description for TabControlBase.
	/// </summary>
	public class TabControlBase : TabControl
	{
		private const int WM_PAINT = 0x000F;
		private const int WM_ERASEBKGND = 0x0014;
		private const uint TCIF_TEXT = 0x0001;
		private const uint TCIF_IMAGE = 0x0002;
		private const uint TCHT_ONITEM = 0x0006;
		private const int TCM_SETITEM = 0x133D;
		private const int TCM_HITTEST = 0x130D;

		public TabControlBase()
		{
		}

		protected override void WndProc(ref Message m)
		{
			// The native handler runs first, so the managed paint calls below draw over the
			// control's own output.
			base.WndProc (ref m);

			switch (m.Msg)
			{
				case WM_PAINT:
					// The Graphics created here is disposed once painting is done.
					using (Graphics g = Graphics.FromHwnd(Handle))
						OnPaint(new PaintEventArgs(g, this.ClientRectangle));
					break;
				case WM_ERASEBKGND:
					// For WM_ERASEBKGND, WParam carries the device context to draw on.
					using (Graphics g = Graphics.FromHdc(m.WParam))
						OnPaintBackground(new PaintEventArgs(g, this.ClientRectangle));
					break;
			}
		}

		public void SetItem(int index, string text)
		{
			TCITEM tci = new TCITEM();

			tci.mask = TCIF_TEXT;
			// The text and the structure are copied into unmanaged memory; SendMessage is
			// synchronous, so both can be freed as soon as it returns.
			tci.pszText = Marshal.StringToHGlobalAuto(text);

			IntPtr lptci = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(TCITEM)));
			Marshal.StructureToPtr(tci, lptci, true);

			User32.SendMessage(this.Handle, TCM_SETITEM, index, lptci);

			Marshal.FreeHGlobal(lptci);
			Marshal.FreeHGlobal(tci.pszText);
		}
		public void SetItem(int index, string text, int imageIndex)
		{
			TCITEM tci = new TCITEM();

			// Both masks are set, so the native control reads the text and the image index.
			tci.mask = TCIF_TEXT|TCIF_IMAGE;
			tci.pszText = Marshal.StringToHGlobalAuto(text);
			tci.iImage = imageIndex;

			IntPtr lptci = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(TCITEM)));
			Marshal.StructureToPtr(tci, lptci, true);

			User32.SendMessage(this.Handle, TCM_SETITEM, index, lptci);

			Marshal.FreeHGlobal(lptci);
			Marshal.FreeHGlobal(tci.pszText);
		}

		public int GetPageByPoint(Point pt)
		{
			POINT point = new POINT();
			point.x = pt.X;
			point.y = pt.Y;

			TCHITTESTINFO tchtti = new TCHITTESTINFO();
			tchtti.pt = point;
			// The message returns the index of the tab under the point, or -1 when the point is on
			// no tab.
			tchtti.flags = TCHT_ONITEM;

			IntPtr lptchtti = Marshal.AllocHGlobal(Marshal.SizeOf(tchtti));
			Marshal.StructureToPtr(tchtti, lptchtti, true);

			int pageIndex = User32.SendMessage(this.Handle, TCM_HITTEST, 0, (int)lptchtti);
			Marshal.FreeHGlobal(lptchtti);
			return pageIndex;
		}
		
		/// <summary>
		/// The override only passes through to the base, with attributes that show BackColor in the
		/// designer and in IntelliSense.
		/// </summary>
		[Browsable(true)]
		[EditorBrowsable(EditorBrowsableState.Always)]
		public override Color BackColor
		{
			get
			{
				return base.BackColor;
			}
			
			set
			{
				base.BackColor = value;
			}
		}
	}
}
