/*
 * Ranks task list items at three levels, Low through High, valued 0 to 2.
 */
namespace ELDENIA.ADK.UI.Logging
{
	public enum TaskListItemPriority
	{
		Low,
		Normal,
		High
	}
}
