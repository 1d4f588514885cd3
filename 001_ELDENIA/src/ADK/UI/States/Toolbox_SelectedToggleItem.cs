using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// Specification of the corresponding element in the toolbox ("SelectedToggleItem"), yielding the actually selected item.
	/// </summary>
	[StateAttribute()]
	public class Toolbox_SelectedToggleItem: StateString
	{
	
		/// <summary>
		/// The toggle item name is stored unchanged as the string state's value.
		/// </summary>
		public Toolbox_SelectedToggleItem(string toggleItem): base(toggleItem){}
	}
}
