namespace ELDENIA.ADK.UI.Logging
{
	/// <summary>
	/// A text log control: shows the items of its log manager, and offers the selected text as a
	/// data source (it accepts no data).
	/// </summary>
	public interface ITextLogControl : ILogControl, IDataSourceControl, IDataTargetControl
	{
	}
}
