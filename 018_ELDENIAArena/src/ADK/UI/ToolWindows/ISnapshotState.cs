using System;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// A property wrapper whose whole edited state can be taken and put back, so that a dialog edit
	/// of it is undone and redone as one action.
	/// </summary>
	public interface ISnapshotState
	{
		object Snapshot { get; set; }
	}
}
