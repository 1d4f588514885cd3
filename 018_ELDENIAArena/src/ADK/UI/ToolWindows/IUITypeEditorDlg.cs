using System;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// The dialog that a HistorySnapshotUITypeEditor shows: the edited value and whether it changed.
	/// </summary>
	public interface IUITypeEditorDlg
	{
		bool IsDirty { get; }
		object Value { get; }
		DialogResult ShowDialog();
	}
}
