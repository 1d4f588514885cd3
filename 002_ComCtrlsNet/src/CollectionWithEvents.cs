/*
 * Raises events around CollectionBase's changes: each CollectionBase hook, which runs just before
 * or just after the inner list changes, fires its matching event when it has listeners. A removal
 * fires Removed and then AfterRemove. IndexOf and IsIndexValid read the same list.
 */
using System;
using System.Collections;
using ComCtrlsNet.GridControlInternals;
using ComCtrlsNet.MenuCollections;

namespace ComCtrlsNet
{
	/// <summary>
	/// A CollectionBase that tells listeners when items are inserted, removed or set and when it
	/// is cleared.
	/// </summary>
	public class CollectionWithEvents : CollectionBase
	{
		public event CollectionClear Clearing;
		public event CollectionClear Cleared;
		public event CollectionChange Inserting;
		public event CollectionChange Inserted;
		public event CollectionChange Removing;
		public event CollectionChange Removed;
		public event CollectionChangeHandler AfterRemove;

		protected override void OnClear()
		{
			if (Clearing != null) Clearing();
		}

		protected override void OnClearComplete()
		{
			if (Cleared != null) Cleared();
		}

		/// <summary>
		/// CollectionBase calls this before inserting, so an exception thrown by an Inserting
		/// handler stops the insert.
		/// </summary>
		protected override void OnInsert(int index, object value)
		{
			if (Inserting != null) Inserting(index, value);
		}

		protected override void OnInsertComplete(int index, object value)
		{
			if (Inserted != null) Inserted(index, value);
		}

		protected override void OnRemove(int index, object value)
		{
			if (Removing != null) Removing(index, value);
		}

		protected override void OnRemoveComplete(int index, object value)
		{
			if (Removed != null) Removed(index, value);
			// Runs after Removed and passes the collection as sender, with the index and the
			// removed value in the event arguments.
			if (AfterRemove != null) AfterRemove(this, new GridControlInternals.CollectionChangeEventArgs(index, value));
		}

		public int IndexOf(object value)
		{
			return List.IndexOf(value);
		}

		public bool IsIndexValid(int index)
		{
			// With Count 3, indexes 0, 1 and 2 are valid and 3 is not.
			return index >= 0 && index < Count;
		}
	}
}
