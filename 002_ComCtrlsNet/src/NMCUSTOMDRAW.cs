/*
 * Custom draw notice data; ListViewEx picks its reply by dwDrawStage and reads dwItemSpec as the
 * row.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	[StructLayout(LayoutKind.Sequential)]
	public struct NMCUSTOMDRAW
	{
		public NMHDR hdr;
		public int dwDrawStage;
		public IntPtr hdc;
		public RECT rc;
		public int dwItemSpec;
		public int uItemState;
		public IntPtr lItemlParam;
	}
}
