using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	/// <summary>
	/// A Win32 color value: red in the low byte, then green and blue.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct COLORREF
	{
		public uint ColorDWORD;

		public COLORREF(Color color)
		{
			ColorDWORD = (uint)color.R + (((uint)color.G) << 8) + (((uint)color.B) << 16);
		}

		public Color GetColor()
		{
			return Color.FromArgb((int)(0x000000FFU & ColorDWORD), (int)(0x0000FF00U & ColorDWORD) >> 8, (int)(0x00FF0000U & ColorDWORD) >> 16);
		}
	}
}
