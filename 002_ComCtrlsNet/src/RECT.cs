/*
 * Native rectangle given by its four edges, not by a location and size.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	[StructLayout(LayoutKind.Sequential)]
	public struct RECT
	{
		public int left;
		public int top;
		public int right;
		public int bottom;

		/// <summary>
		/// Right and bottom are X+Width and Y+Height, so Rectangle(1,2,10,5) gives 1,2,11,7.
		/// </summary>
		public RECT(Rectangle rect)
		{
			left = rect.Left;
			top = rect.Top;
			right = rect.Right;
			bottom = rect.Bottom;
		}
	}
}
