/*
 * Tab control item data; mask picks the fields used, and pszText is a raw pointer sized by
 * cchTextMax.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	[StructLayout(LayoutKind.Sequential)]
	public struct TCITEM
	{
		public uint mask;
		public int dwState;
		public int dwStateMask;
		public IntPtr pszText;
		public int cchTextMax;
		public int iImage;
		public IntPtr lParam;
	}
}
