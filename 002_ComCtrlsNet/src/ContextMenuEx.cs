using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ComCtrlsNet.MenuCollections;

namespace ComCtrlsNet
{
	/// <summary>
	/// A context menu of MenuItemEx commands. TrackPopup shows the visible commands, with their
	/// sub-commands, at a screen point; choosing one runs its PerformClick.
	/// </summary>
	public class ContextMenuEx : Component
	{
		private MenuCommandCollection _menuItems;
		private ContextMenuStrip _strip;

		public ContextMenuEx()
		{
			_menuItems = new MenuCommandCollection();
			_menuItems.OwnerControl = this;
		}

		public MenuCommandCollection MenuItems
		{
			get { return _menuItems; }
		}

		/// <summary>
		/// The menu shown by the last TrackPopup, while it is open.
		/// </summary>
		public ContextMenuStrip Strip
		{
			get { return _strip; }
		}

		public void TrackPopup(Point screenPos)
		{
			TrackPopup(screenPos, false);
		}

		/// <summary>
		/// Shows the menu at screenPos; with selectFirstItem the first command is selected.
		/// </summary>
		public void TrackPopup(Point screenPos, bool selectFirstItem)
		{
			if (_strip != null)
				_strip.Dispose();
			_strip = new ContextMenuStrip();
			AddItems(_strip.Items, _menuItems);
			if (_strip.Items.Count == 0)
				return;
			_strip.Show(screenPos);
			if (selectFirstItem)
				_strip.Items[0].Select();
		}

		private static void AddItems(ToolStripItemCollection target, MenuItemsElementaryCollection items)
		{
			foreach (MenuItemEx item in items)
			{
				if (!item.Visible)
					continue;
				if (item.Text == "-")
				{
					target.Add(new ToolStripSeparator());
					continue;
				}
				ToolStripMenuItem mi = new ToolStripMenuItem(item.Text, item.Image);
				mi.Enabled = item.Enabled;
				mi.Checked = item.Checked;
				if (item.Shortcut != Shortcut.None)
					mi.ShortcutKeys = (Keys)item.Shortcut;
				if (item.IsParent)
				{
					AddItems(mi.DropDownItems, item.MenuItems);
					MenuItemEx parent = item;
					mi.DropDownOpening += delegate { parent.OnPopupStart(); };
					mi.DropDownClosed += delegate { parent.OnPopupEnd(); };
				}
				else
				{
					MenuItemEx command = item;
					mi.Click += delegate { command.PerformClick(); };
				}
				target.Add(mi);
			}
		}
	}
}
