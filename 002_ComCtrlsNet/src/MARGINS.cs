/*
 * Four native margin widths, laid out in sequence: left, right, top, then bottom.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	[StructLayout(LayoutKind.Sequential)]
	public struct MARGINS
	{
		public int cxLeftWidth;
		public int cxRightWidth;
		public int cyTopHeight;
		public int cyBottomHeight;
	}
}
