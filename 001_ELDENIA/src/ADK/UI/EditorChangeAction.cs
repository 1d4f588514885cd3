namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// What happened to an editor window (EditorWindows_LastEditorChange state).
	/// </summary>
	public enum EditorChangeAction
	{
		New, NewDocument, OpenDocument, ActivatedDocument, ClosedDocument, Changing, Changed, ChangedName,
		EditorOpened, EditorClosed
	}
}
