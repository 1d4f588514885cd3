namespace ELDENIA.ADK.UI.Logging
{
	#region ILogControl

	/// <summary>
	/// Controls implementing this interface have a built in support for LogManager engine
	/// </summary>
	public interface ILogControl
	{
		ILogManager LogManager { get; }
		/// <summary>
		/// TextLogControl clears its own text and the manager's items here.
		/// </summary>
		void ClearLog();
	}
	#endregion
}
