using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Internal list access of a store collection.
	/// </summary>
	public interface IListInt
	{
		void RemoveAtInt(int index);
		void InsertInt(int index, object value);
		void RemoveInt(object value);
		bool ContainsInt(object value);
		void ClearInt();
		int IndexOfInt(object value);
		int AddInt(object value);
		void CopyToInt(Array array, int index);
	}
}
