/*
 * Declares the log manager contract: adding, removing and clearing items, bracketing updates with
 * BeginUpdate and EndUpdate or CancelUpdate, filtering, navigation through a navigation service,
 * and events on add, clear, removal and navigation.
 */
using System;
using ELDENIA.ADK.UI.Navigation;

namespace ELDENIA.ADK.UI.Logging
{
	public delegate void ItemAddedHandler(object sender, ItemAddedArgs args);
	public delegate void ItemInfoHandler(object sender, ItemInfoArgs args);

	/// <summary>
	/// Defines a simple interface for LogManager engine.
	/// </summary>
	public interface ILogManager
	{
		int AddItem(LogItemBase logItem);
		int AddItem(string text);
		void AddItemRange(LogItemBase[] logItems);
		void Clear();
		void ClearByType(Type itemType);
		void BeginUpdate();
		void EndUpdate();
		void CancelUpdate();
		/// <summary>
		/// TextLogControl calls this only for items whose CanNavigate is true and returns its
		/// result from NavigateRow.
		/// </summary>
		bool NavigateItem(LogItemBase item);
		void RemoveItem(int index);
		void RemoveItem(LogItemBase logItem);
		LogItemsCollection Items { get; }
		bool IsUpdating { get; }
		IFilter Filter { get; set; }
		INavigationService NavigationService { get; set; }
		event ItemInfoHandler ItemNavigated;
		event ItemAddedHandler ItemAdded;
		event EventHandler Cleared;
		event ItemInfoHandler BeforeItemRemoved;
	}
}
