/*
 * Request for hover or leave notices on hwndTrack; dwFlags takes TRACKMOUSEEVENTS values.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	[StructLayout(LayoutKind.Sequential)]
	public struct TRACKMOUSEEVENT
	{
		public int cbSize;
		public int dwFlags;
		public IntPtr hwndTrack;
		public int dwHoverTime;
	}
}
