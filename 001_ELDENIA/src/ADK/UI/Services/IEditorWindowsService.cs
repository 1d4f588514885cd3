using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Editors;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// The editor windows service as the packages see it.
	/// </summary>
	public interface IEditorWindowsService
	{
		EditorWindowsCollection EditorWindows { get; }
		EditorWindow ActiveEditorWindow { get; }
		EditorWindow OpenEditor(BCBase dataObject);
	}
}
