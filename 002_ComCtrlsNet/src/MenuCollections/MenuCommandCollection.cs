/*
 * A menu item collection that links each added item to the owner command, the owner control and
 * this collection, and clears those links on removal. A change of either owner is pushed to every
 * item it holds.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;

namespace ComCtrlsNet.MenuCollections
{
	public class MenuCommandCollection : MenuItemsElementaryCollection
	{
		protected MenuItemEx _ownerCommand;
		protected object _ownerControl;

		public MenuCommandCollection() : base()
		{
		}

		public override MenuItemEx Add(MenuItemEx value)
		{
			value.SetParentCommand(this._ownerCommand);
			value.SetParentControl(this._ownerControl);
			value.ParentCollection = this;
			this.List.Add(value);
			return value;
		}

		public override void Remove(MenuItemEx value)
		{
			this.List.Remove(value);
			value.SetParentCommand(null);
			value.SetParentControl(null);
			value.ParentCollection = null;
		}
		public override void RemoveAll()
		{
			// Items are removed from the end so the remaining indices stay valid. Each one goes
			// through Remove, so its links are cleared, unlike the base RemoveAll.
			for (int i = this.Count - 1; i >= 0;  i--)
			{
				this.Remove(this[i]);
			}
		}

		public MenuItemEx OwnerCommand
		{
			get { return _ownerCommand; }
			set 
			{
				// Only a changed owner is pushed to the items; setting the same value does
				// nothing.
				if (value != _ownerCommand)
				{
					_ownerCommand = value;
					foreach (MenuItemEx item in this.List)
					{
						item.SetParentCommand(value);
					}
				}
			}
		}

		public Object OwnerControl
		{
			get { return _ownerControl; }
			set
			{
				if (value != _ownerControl)
				{
					_ownerControl = value;
					foreach (MenuItemEx item in this.List)
					{
						item.SetParentControl(value);
					}
				}
			}
		}

	}
}
