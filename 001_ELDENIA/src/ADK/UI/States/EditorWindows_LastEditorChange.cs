using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Editors;

namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// The last change of an editor window: what happened and to which data object's editor.
	/// </summary>
	[State]
	public class EditorWindows_LastEditorChange : StateBase
	{
		private EditorChangeAction m_action;
		private EditorWindow m_editor;
		private BCBase m_data;
		private BCBase m_oldData;

		public EditorWindows_LastEditorChange(EditorChangeAction action, EditorWindow editor)
			: this(action, editor, null)
		{
		}

		/// <param name="oldData">The editor's previous data object (when it changed, e.g. renamed).</param>
		public EditorWindows_LastEditorChange(EditorChangeAction action, EditorWindow editor, BCBase oldData)
		{
			m_action = action;
			m_editor = editor;
			m_data = editor != null ? editor.DataObject : null;
			m_oldData = oldData;
		}

		public EditorChangeAction Action
		{
			get { return m_action; }
		}

		public EditorWindow Editor
		{
			get { return m_editor; }
		}

		/// <summary>
		/// The data object of the editor at the time of the change.
		/// </summary>
		public BCBase Data
		{
			get { return m_data; }
		}

		/// <summary>
		/// The registered id of the editor (null when there is none).
		/// </summary>
		public string EditorId
		{
			get { return m_editor != null ? m_editor.EditorID : null; }
		}

		public BCBase OldData
		{
			get { return m_oldData; }
		}

		public override object ObjectValue
		{
			get { return m_action; }
		}
	}
}
