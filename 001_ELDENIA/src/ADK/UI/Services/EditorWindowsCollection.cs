using System.Collections.Generic;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Editors;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// The open editor windows.
	/// </summary>
	public class EditorWindowsCollection : List<EditorWindow>
	{
		/// <summary>
		/// The editors of the registered editor id (the [EditorWnd] id).
		/// </summary>
		public EditorWindow[] GetEditorsByID(string editorID)
		{
			return FindAll(delegate(EditorWindow ew) { return ew.EditorID == editorID; }).ToArray();
		}

		/// <summary>
		/// The first editor of dataObject (null if none).
		/// </summary>
		public EditorWindow GetEditor(BCBase dataObject)
		{
			EditorWindow[] editors = GetEditorsByDataObject(dataObject);
			return editors.Length > 0 ? editors[0] : null;
		}

		/// <summary>
		/// The editors of the business object with the ID of dataObject.
		/// </summary>
		public EditorWindow[] GetEditorsByDataObject(BCBase dataObject)
		{
			List<EditorWindow> result = new List<EditorWindow>();
			if (dataObject != null)
				foreach (EditorWindow ew in this)
					if (ew.DataObject != null && ew.DataObject.ID == dataObject.ID)
						result.Add(ew);
			return result.ToArray();
		}
	}
}
