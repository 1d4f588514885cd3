/*
 * Backed by uint so that TME_CANCEL's top bit and HOVER_DEFAULT fit.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ComCtrlsNet
{
	/// <summary>
	/// TRACKMOUSEEVENT flags.
	/// </summary>
	public enum TRACKMOUSEEVENTS : uint
	{
		TME_HOVER = 0x00000001,
		TME_LEAVE = 0x00000002,
		TME_NONCLIENT = 0x00000010,
		TME_QUERY = 0x40000000,
		TME_CANCEL = 0x80000000,
		/// <summary>
		/// Goes in dwHoverTime rather than dwFlags; read as an int it is -1.
		/// </summary>
		HOVER_DEFAULT = 0xFFFFFFFF
	}
}
