using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Layouts;
using ELDENIA.ADK.UI.Services;

namespace ELDENIA.ADK.UI.Editors
{
	/// <summary>
	/// Base of the editor windows: an MDI child of the main window that edits one business
	/// object (DataObject). The editor windows service opens, activates and closes them.
	/// </summary>
	public class EditorWindow : Form
	{
		protected EditorWindowsServiceProvider m_serviceprovider;
		private BCBase m_dataObject;
		private bool m_isModified;
		private bool m_autoApply;
		private string m_editorID;
		private bool m_closing;

		/// <summary>
		/// True when closing the editor asks about unapplied changes.
		/// </summary>
		protected bool m_closePrompt = true;

		/// <summary>
		/// Designer constructor.
		/// </summary>
		public EditorWindow()
		{
		}

		public EditorWindow(EditorWindowsServiceProvider ewsp, BCBase dataObject)
		{
			m_serviceprovider = ewsp;
			m_dataObject = dataObject;
			if (dataObject != null)
				Text = dataObject.Name;
		}

		public BCBase DataObject
		{
			get { return m_dataObject; }
		}

		/// <summary>
		/// True when the editor holds changes not yet applied to the data.
		/// </summary>
		public bool Dirty
		{
			get { return m_isModified; }
			set { m_isModified = value; }
		}

		/// <summary>
		/// True when the editor's changes are applied on close without asking.
		/// </summary>
		public bool AutoApply
		{
			get { return m_autoApply; }
			set { m_autoApply = value; }
		}

		/// <summary>
		/// The id the editor is registered under ([EditorWnd]).
		/// </summary>
		public string EditorID
		{
			get { return m_editorID; }
			set { m_editorID = value; }
		}

		/// <summary>
		/// Called when the application's package mode changes.
		/// </summary>
		protected virtual void ModeChangeHandler(ELDENIA.ADK.UI.States.StateBase state)
		{
		}

		/// <summary>
		/// False when the editor cannot be initialized (it is then not shown).
		/// </summary>
		protected virtual bool BeforeInitialize()
		{
			return true;
		}

		/// <summary>
		/// Builds the editor's content from its data object.
		/// </summary>
		protected virtual void Initialize()
		{
		}

		protected virtual void AfterShowEditor()
		{
		}

		/// <summary>
		/// Initializes and shows the editor.
		/// </summary>
		public virtual void ShowEditorWindow()
		{
			if (!BeforeInitialize())
				return;
			Initialize();
			Show();
			AfterShowEditor();
		}

		/// <summary>
		/// The layouts of the editor that are kept from one session to the next.
		/// </summary>
		protected virtual IEnumerable<ControlLayout> ProvidePersistentLayout()
		{
			yield break;
		}

		/// <summary>
		/// The data states of the editor that are kept with the document.
		/// </summary>
		protected virtual IEnumerable<ControlLayout> ProvidePersistentDataState()
		{
			yield break;
		}

		/// <summary>
		/// Writes the editor's changes to the data object.
		/// </summary>
		public void ApplyChanges()
		{
			PromptResult result = PromptResult.OK;
			OnApplyChanges(ref result);
		}

		/// <summary>
		/// Applies the changes when result is OK; an editor may turn the result into Cancel.
		/// </summary>
		protected virtual void OnApplyChanges(ref PromptResult result)
		{
			if (result == PromptResult.OK)
				m_isModified = false;
		}

		/// <summary>
		/// Closes the editor; with promptWhenModified the user is asked whether to apply unapplied
		/// changes (Cancel keeps it open). True when it was closed.
		/// </summary>
		public virtual bool CloseEditor(bool promptWhenModified)
		{
			if (m_isModified && promptWhenModified)
			{
				DialogResult result = m_autoApply ? DialogResult.Yes : MessageBox.Show(this, "Apply the changes of '" + Text + "'?", Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
				if (result == DialogResult.Cancel)
					return false;
				if (result == DialogResult.Yes)
				{
					PromptResult prompt = PromptResult.OK;
					OnApplyChanges(ref prompt);
					if (prompt == PromptResult.Cancel)
						return false;
				}
			}
			m_isModified = false;
			if (!m_closing)
				Close();
			return true;
		}

		/// <summary>
		/// The window's close box (or the main window's close) closes the editor through CloseEditor.
		/// </summary>
		protected override void OnFormClosing(FormClosingEventArgs e)
		{
			m_closing = true;
			if (!e.Cancel)
				e.Cancel = !CloseEditor(m_closePrompt);
			m_closing = false;
			base.OnFormClosing(e);
		}
		protected BusinessClasses.BCBase m_instance { get { return DataObject; } }
	}
}
