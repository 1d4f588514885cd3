/*
 * Toolbar button description; the four bytes keep fsState, fsStyle and two padding bytes before
 * dwData.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	[StructLayout(LayoutKind.Sequential)]
	public struct TBBUTTON
	{
		public int iBitmap;
		public int idCommand;
		public byte fsState;
		public byte fsStyle;
		public byte bReserved0;
		public byte bReserved1;
		public IntPtr dwData;
		public IntPtr iString;
	}
}
