using System;
using System.ComponentModel;
using System.Windows.Forms;
using ELDENIA.ADK.UI.BusinessClasses;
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
		public bool IsModified
		{
			get { return m_isModified; }
			set { m_isModified = value; }
		}

		/// <summary>
		/// Writes the editor's changes to the data object.
		/// </summary>
		public virtual void ApplyChanges()
		{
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
				DialogResult result = MessageBox.Show(this, "Apply the changes of '" + Text + "'?", Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
				if (result == DialogResult.Cancel)
					return false;
				if (result == DialogResult.Yes)
					ApplyChanges();
			}
			m_isModified = false;
			Close();
			return true;
		}
	}
}
