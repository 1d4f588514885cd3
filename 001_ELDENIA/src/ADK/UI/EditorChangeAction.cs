namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// What happened to an editor window (EditorWindows_LastEditorChange state). The 3D package reads an editor
	/// come to the front (an opened editor is activated) and a closed editor as EditorOpened and EditorClosed.
	/// </summary>
	public enum EditorChangeAction
	{
		New, NewDocument, OpenDocument, ActivatedDocument, ClosedDocument, Changing, Changed, ChangedName,
		EditorOpened = ActivatedDocument, EditorClosed = ClosedDocument
	}
}
