namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// What happened to an editor window (EditorWindows_LastEditorChange state). The 3D package reads an opened
	/// and a closed editor as EditorOpened and EditorClosed.
	/// </summary>
	public enum EditorChangeAction
	{
		New, NewDocument, OpenDocument, ActivatedDocument, ClosedDocument, Changing, Changed, ChangedName,
		EditorOpened = OpenDocument, EditorClosed = ClosedDocument
	}
}
