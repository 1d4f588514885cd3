/*
 * Rebar-wide settings; fMask says whether himl, an image list handle, is used.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	[StructLayout(LayoutKind.Sequential)]
	public struct REBARINFO
	{
		public int cbSize;
		public int fMask;
		public IntPtr himl;
	}
}
