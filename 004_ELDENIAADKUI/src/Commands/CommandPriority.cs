/*
 * Orders command priorities; Last aliases Low and First aliases High.
 */
namespace ELDENIA.ADK.UI.Commands
{
	#region CommandPriority

	public enum CommandPriority
	{
		Low = 1,
		Last = Low,
		Normal = 2,
		High = 3,
		First = High
	}

	#endregion // CommandPriority
}
