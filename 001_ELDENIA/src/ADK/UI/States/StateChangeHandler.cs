namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// Called by the state service when a subscribed state changes.
	/// </summary>
	public delegate void StateChangeHandler(StateBase state);
}
