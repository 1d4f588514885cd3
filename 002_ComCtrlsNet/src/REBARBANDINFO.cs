/*
 * Band settings exchanged with a native rebar, with fields in native order; fMask names the fields
 * a call reads or fills.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
	public struct REBARBANDINFO
	{
		/// <summary>
		/// cbSize is expected to hold the marshalled size of this struct.
		/// </summary>
		public int cbSize;
		public int fMask;
		public int fStyle;
		public COLORREF clrFore;
		public COLORREF clrBack;
		/// <summary>
		/// The text travels as a raw pointer, with cch giving its length.
		/// </summary>
		public IntPtr lpText;
		public int cch;
		public int iImage;
		public IntPtr hwndChild;
		public int cxMinChild;
		public int cyMinChild;
		public int cx;
		public IntPtr hbmBack;
		public int wID;
		public int cyChild;
		public int cyMaxChild;
		public int cyIntegral;
		public int cxIdeal;
		public IntPtr lParam;
		public int cxHeader;
	}
}
