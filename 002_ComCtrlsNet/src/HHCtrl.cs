/*
 * Declares the HtmlHelp function of hhctrl.ocx through P/Invoke, with commands that choose whether
 * the help window shows a topic, the contents, the index or search.
 */
namespace ComCtrlsNet
{
	using System;
	using System.Runtime.InteropServices;

	public class HHCtrl
	{
		protected const string _HHCTRLOCX = "hhctrl.ocx";

		public const int HH_DISPLAY_TOPIC = 0x0000;
		public const int HH_DISPLAY_TOC = 0x0001;
		public const int HH_DISPLAY_INDEX = 0x0002;
		public const int HH_DISPLAY_SEARCH = 0x0003;

		/// <summary>
		/// HtmlHelp API   (From HTMLHELP.H)
		/// </summary>
		[DllImport(_HHCTRLOCX,CharSet=CharSet.Auto) ]
		public static extern int HtmlHelp(IntPtr parentHWnd, [MarshalAs(UnmanagedType.LPTStr)]string pszFile, int uCommand, string dwData);
	}
}
