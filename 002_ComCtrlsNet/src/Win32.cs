using System;
using System.Runtime.InteropServices;


namespace ComCtrlsNet
{
	public enum ClipboardFormats : uint
	{
		CF_TEXT=1,
		CF_BITMAP=2,
		CF_METAFILEPICT=3,
		CF_SYLK=4,
		CF_DIF=5,
		CF_TIFF=6,
		CF_OEMTEXT=7,
		CF_DIB=8,
		CF_PALETTE=9,
		CF_PENDATA=10,
		CF_RIFF=11,
		CF_WAVE=12,
		CF_UNICODETEXT=13,
		CF_ENHMETAFILE=14,
		CF_HDROP=15,
		CF_LOCALE=16,
		/// <summary>
		/// CF_MAX lies one past CF_LOCALE.
		/// </summary>
		CF_MAX =17,
		CF_OWNERDISPLAY=0x0080,
		CF_DSPTEXT=0x0081,
		CF_DSPBITMAP=0x0082,
		CF_DSPMETAFILEPICT=0x0083,
		CF_DSPENHMETAFILE=0x008E,
		/// <summary>
		/// The PRIVATE and GDIOBJ pairs bound inclusive ranges of format numbers, not single
		/// formats.
		/// </summary>
		CF_PRIVATEFIRST=0x0200,
		CF_PRIVATELAST=0x02FF,
		CF_GDIOBJFIRST=0x0300,
		CF_GDIOBJLAST=0x03FF
	}

	/// <summary>
	/// Style bits meant to be combined with OR, even though the enum has no Flags attribute.
	/// </summary>
	public enum ClassStyles : int
	{
		CS_VREDRAW=0x1,
		CS_HREDRAW=0x2,
		CS_DBLCLKS=0x8,
		CS_OWNDC=0x20,
		CS_CLASSDC=0x40,
		CS_PARENTDC=0x80,
		CS_NOCLOSE=0x200,
		CS_SAVEBITS=0x800,
		CS_BYTEALIGNCLIENT=0x1000,
		CS_BYTEALIGNWINDOW=0x2000,
		CS_GLOBALCLASS=0x4000,
		CS_IME=0x00010000,
		CS_DROPSHADOW=0x00020000
	}

	public enum Animate : int
	{
		No=0,
		Yes=1,
		System=2
	}

	public enum Animation : int 
	{
		System=1048576,
		Blend=524288,
		/// <summary>
		/// Built from AnimateFlags values: 262144 is AW_SLIDE (0x40000), and 16 is AW_CENTER.
		/// SlideHorVerPositive, for example, is AW_SLIDE|AW_HOR_POSITIVE|AW_VER_POSITIVE.
		/// </summary>
		SlideCenter=262144+16,
		SlideHorVerPositive=262144+1+4,
		SlideHorVerNegative=262144+2+8,
		SlideHorPosVerNegative=262144+1+8,
		SlideHorNegVerPositive=262144+2+4
	}

	public enum AnimateFlags : int
	{
		AW_HOR_POSITIVE=0x00000001, // Animates the window from left to right.
		AW_HOR_NEGATIVE=0x00000002, // Animates the window from right to left.
		AW_VER_POSITIVE=0x00000004, // Animates the window from top to bottom.
		AW_VER_NEGATIVE=0x00000008, // Animates the window from bottom to top.
		AW_CENTER=0x00000010,				// If the AW_CENTER flag is specified, the effects are simple and complex roll.
		AW_HIDE=0x00010000,					// Hides the window. By default, the window is shown.
		AW_ACTIVATE=0x00020000,			// Activates the window. Do not use this value with AW_HIDE.
		AW_SLIDE=0x00040000,				// Uses slide animation. By default, roll animation is used.
		AW_BLEND=0x00080000					// Uses a fade effect. This can be used only if hwnd is a top-level window.
	}

	/// <summary>
	/// Declared as byte to match the one-byte fields of BLENDFUNCTION.
	/// </summary>
	public enum AlphaFlags : byte
	{
		AC_SRC_OVER=0x00, // This is the only BlendOp currently supported.
		AC_SRC_ALPHA=0x01 // The AlphaFormat member is AC_SRC_ALPHA 
	}

	// http://msdn.microsoft.com/library/default.asp?url=/library/en-us/gdi/pantdraw_76mt.asp
	public enum BrushStyles : int
	{
		BS_SOLID = 0,                   // solid fill 
		BS_NULL  = 1,                   // null fill (0, or BS_HOLLOW)
		/// <summary>
		/// An alias; it has the same value as BS_NULL.
		/// </summary>
		BS_HOLLOW = BS_NULL,			// name borrowed from Win3.0
		BS_HATCHED = 2,                 // hatched fill 
		BS_PATTERN = 3,                 // use pattern bitmap 
		BS_INDEXED = 4,                 // use indexed bitmap 
		BS_DIBPATTERN = 5,              // use DIB bitmap 
		BS_DIBPATTERNPT = 6,            // use DIB bitmap (from memory) 
		BS_PATTERN8X8 = 7,              // use 8x8 pattern bitmap 
		BS_DIBPATTERN8X8 = 8,           // use 8x8 DIB pattern bitmap 
		BS_MONOPATTERN = 9              // use 8x8 monochrome pattern bitmap 
	}

	/// <summary>
	/// The underlying type is uint because 0xFFFFFFFF does not fit in int.
	/// </summary>
	public enum ColorConstants : uint
	{
		CLR_NONE = 0xFFFFFFFF,
		CLR_DEFAULT = 0xFF000000
	}

	[StructLayout(LayoutKind.Sequential)]
		public struct COLORSCHEME 
	{ 
		/// <summary>
		/// By Win32 convention, the caller sets this to the byte size of the structure before
		/// passing it.
		/// </summary>
		public UInt32 dwSize; 
		public COLORREF clrBtnHighlight; 
		public COLORREF clrBtnShadow;
	} 
	
	public enum CombineFlags : int
	{
		RGN_AND=1,
		RGN_OR=2,
		RGN_XOR=3,
		RGN_DIFF=4,
		RGN_COPY=5
	}

	[StructLayout(LayoutKind.Sequential)]
	public struct COPYDATASTRUCT
	{
		public IntPtr dwData;
		public int    cbData;
		public IntPtr lpData;
	}
}
