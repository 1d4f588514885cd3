using System.Collections.Generic;
using ELDENIA.ADK.UI.BusinessClasses;

namespace ELDENIA.ADK.UI.Editors
{
	/// <summary>
	/// The open editor windows.
	/// </summary>
	public class EditorWindowsCollection : List<EditorWindow>
	{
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
