/*
 * A list of MenuItemEx with lookup by index or ID, visibility scans, merge-order grouping, sorting
 * and copying to an array. Add, Remove and RemoveAll are virtual. AddRange, Refill and Insert go
 * through Add, and Refill also goes through RemoveAll, so a subclass's bookkeeping runs for them.
 */
using System;
using System.Collections;
using System.ComponentModel.Design.Serialization;

namespace ComCtrlsNet.MenuCollections
{
	public class MenuItemsElementaryCollection : CollectionWithEvents
	{
		public MenuItemsElementaryCollection()
		{
		}

		public MenuItemsElementaryCollection(MenuItemEx[] MenuItems) : this()
		{
			this.AddRange(MenuItems);
		}

		public virtual MenuItemEx Add(MenuItemEx value)
		{
			this.List.Add(value);
			return value;
		}
		public void AddRange(MenuItemEx[] values)
		{
			foreach (MenuItemEx item in values)
			{
				this.Add(item);
			}
		}

		public void Refill(MenuItemEx[] values)
		{
			this.RemoveAll();
			this.AddRange(values);
		}
		public virtual void Remove(MenuItemEx value)
		{
			this.List.Remove(value);
		}
		public virtual void RemoveAll()
		{
			this.Clear();
		}
		public void Insert(int index, MenuItemEx value)
		{
			// Calling Add first lets an override do its work; the item is then moved from the end
			// of the inner list to index. LastIndexOf picks the copy just added even when the item
			// was already present.
			this.Add(value);
			this.InnerList.RemoveAt(this.InnerList.LastIndexOf(value));
			this.InnerList.Insert(index, value);
		}
		public int CountVisibleItems(bool IgnoreSeparators)
		{
			int count = 0;
			foreach ( MenuItemEx MI in this.List)
			{
				if (MI.Visible)
				{
					// A visible item counts unless IgnoreSeparators is true and its Text is "-".
					// For three visible items, one of them a separator, the count is 3, or 2 with
					// IgnoreSeparators.
					if (!((MI.Text == "-") && IgnoreSeparators))
						count++;
				}
			}
			return count;
		}
		public bool Contains(MenuItemEx value)
		{
			return this.List.Contains(value);
		}
		public bool Contains(string id)
		{
			foreach (MenuItemEx itm in this.List)
			{
				if (itm.ID == id)
				{
					return true;
				}
			}
			return false;
		}
		public MenuItemEx this[int index]
		{
			get { return this.List[index] as MenuItemEx; }
		}
		public MenuItemEx this[string ID]
		{
			get
			{
				foreach ( MenuItemEx MI in this.List )
				{
					// IDs are compared as strings; the first match wins, and null means no match.
					if (MI.ID == ID)
					{
						return MI;
					}
				}
				return null;
			}
		}

		public int[] UsedMergeOrderValues
		{
			get 
			{
				// Each distinct MergeOrder appears once, in ascending order: items with orders 3,
				// 1, 3 give [1, 3].
				if (this.Count == 0)
					return new int[0];

				ArrayList order = new ArrayList();
				foreach (MenuItemEx item in this)
				{
					if (! order.Contains( item.MergeOrder))
						order.Add(item.MergeOrder);
				}
				order.Sort();
				return (int[])order.ToArray(typeof(int));
			}
		}

		public MenuItemsElementaryCollection ItemsByMergeOrder(int MergeOrder)
		{
			// The result is a new base collection, so adding items to it runs no subclass linking.
			MenuItemsElementaryCollection returnCollection = new MenuItemsElementaryCollection();
			foreach (MenuItemEx item in this)
			{
				if (item.MergeOrder == MergeOrder) 
					returnCollection.Add(item);
			}
			return returnCollection;
		}

		public MenuItemsElementaryCollection ItemsByMergePriority(MenuItemEx.MergePriorityValues MergePriorityValue)
		{
			MenuItemsElementaryCollection returnCollection = new MenuItemsElementaryCollection();
			foreach (MenuItemEx item in this.List)
			{
				if (item.MergePriority == MergePriorityValue ) returnCollection.Add(item);
			}
			return returnCollection;
		}

		public MenuItemEx NextVisibleItemTo(int index)
		{
			// The search starts after index, so an index of -1 searches the whole list.
			for (int i = index+1; i < this.Count; i++)
			{
				if (this[i].Visible)
					return this[i];
			}
			return null;
		} //will return null if none found
		public MenuItemEx PreviousVisibleItemTo(int index)
		{
			for (int i = index - 1; i >= 0; i--)
			{
				if (this[i].Visible)
					return this[i];
			}
			return null;
		}//will return null if none found

		public int FirstVisibleItemIndex()
		{
			for (int i = 0; i < this.Count; i++)
			{
				if (this[i].Visible)
					return i;
			}
			// Returns -1 when no item is visible or the list is empty.
			return -1;
		}
		public int LastVisibleItemIndex()
		{
			if (this.Count > 0)
			{
				for (int i = this.Count - 1; i >= 0; i--)
				{
					if (this[i].Visible)
						return i;
				}
			}
			return -1;
		}

        public MenuItemEx[] ToArray()
        {
            return (MenuItemEx[])(this.InnerList.ToArray(typeof(MenuItemEx)));
        }

        public void Sort()
        {
            this.InnerList.Sort();
        }

        public void Sort(IComparer Comparer)
        {
            this.InnerList.Sort(Comparer);
        }

		public int IndexOf(MenuItemEx value)
		{
			return this.List.IndexOf(value);
		}

		public bool ContainsVisibleItems(Boolean IgnoreSeparators)
		{
			if (this.CountVisibleItems(IgnoreSeparators) > 0)
				return true;
			else
				return false;
		}
	}
}
