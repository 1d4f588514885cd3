using System;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Represents structure with information about Menu Items.
	/// </summary>
	internal struct MENUITEMINFO
	{
		public uint cbSize; // The length in bytes of the structure.
		public uint fMask; // Members to be retrieved or set
		public uint fType;  // A set of bit flags that specify properties of the menu item.
		public uint fState; // The current state of the menu item.
		public uint wID; // An application-defined value that identifies the menu item.
		public IntPtr hSubMenu; // A handle to the drop-down menu or submenu associated with the menu item.
		public IntPtr hbmpChecked; // A handle to the bitmap to display next to the item if it is checked.
		public IntPtr hbmpUnchecked; // A handle to the bitmap to display next to the item if it is not checked.
		public IntPtr dwItemData; // An application-defined value associated with the menu item.
		public string dwTypeData; // The content of the menu item.
		public uint cch; // The length of the menu item text when information is received about a menu item of the MFT_STRING type.
		public IntPtr hbmpItem;

		/// <summary>
		/// Only fMask is taken from the caller; every other field starts at zero or null.
		/// </summary>
		public MENUITEMINFO(uint fMask)
		{
			this.fMask = fMask;

			this.cbSize = 0;
			this.fType = 0;
			this.fState = 0;
			this.wID = 0;
			this.hSubMenu = IntPtr.Zero;
			this.hbmpChecked = IntPtr.Zero;
			this.hbmpUnchecked = IntPtr.Zero;
			this.dwItemData = IntPtr.Zero;
			this.dwTypeData = null;
			this.cch = 0;
			this.hbmpItem = IntPtr.Zero;

			// cbSize must be set last, after all fields are assigned, because a struct constructor
			// cannot pass "this" before every field is definitely assigned; it holds the
			// marshalled size of the whole structure.
			this.cbSize = (uint)System.Runtime.InteropServices.Marshal.SizeOf(this);
		}
	}
}
