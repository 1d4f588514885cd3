/*
 * Header that opens each notify message; ListViewEx reads code to spot NM_CUSTOMDRAW.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	[StructLayout(LayoutKind.Sequential)]
	public struct NMHDR
	{
		public IntPtr hwndFrom;
		public IntPtr idFrom;
		public int code;
	}
}
