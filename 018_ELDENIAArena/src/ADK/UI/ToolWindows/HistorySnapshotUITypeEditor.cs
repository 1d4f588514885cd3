using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using ELDENIA.ADK.UI.BusinessClasses;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// A property editor that edits in a modal dialog. The state of the wrapper is taken before the
	/// dialog opens (when it is an ISnapshotState), so that ProcessShowDialogResult can record the
	/// edit as one undoable action or put the state back on cancel.
	/// </summary>
	public abstract class HistorySnapshotUITypeEditor : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			IPropertyEditor propEditor = context == null ? null : context.Instance as IPropertyEditor;
			ISnapshotState snapshotOwner = propEditor as ISnapshotState;
			object previousState = snapshotOwner != null ? snapshotOwner.Snapshot : null;
			IUITypeEditorDlg dlg = GetUITypeEditorDlgInstance(propEditor, value);
			DialogResult result = dlg.ShowDialog();
			return ProcessShowDialogResult(context, propEditor, value, previousState, dlg, result);
		}

		protected abstract IUITypeEditorDlg GetUITypeEditorDlgInstance(IPropertyEditor propEditor, object value);

		protected virtual object ProcessShowDialogResult(ITypeDescriptorContext context, IPropertyEditor propEditor,
			object previousValue, object previousState, IUITypeEditorDlg dlg, DialogResult dialogResult)
		{
			if (dialogResult == DialogResult.OK && dlg.IsDirty)
				return dlg.Value;
			return previousValue;
		}

		/// <summary>
		/// Context and service provider for running a file name editor from code, outside the
		/// property grid: it names the property and shows the editor's dialogs modally.
		/// </summary>
		public class EditValueProvider : ITypeDescriptorContext, IServiceProvider, IWindowsFormsEditorService
		{
			private string m_propertyName;

			public EditValueProvider(string propertyName)
			{
				m_propertyName = propertyName;
			}

			public string PropertyName
			{
				get { return m_propertyName; }
			}

			public IContainer Container
			{
				get { return null; }
			}

			public object Instance
			{
				get { return null; }
			}

			public PropertyDescriptor PropertyDescriptor
			{
				get { return null; }
			}

			public bool OnComponentChanging()
			{
				return true;
			}

			public void OnComponentChanged()
			{
			}

			public object GetService(Type serviceType)
			{
				return serviceType == typeof(IWindowsFormsEditorService) ? this : null;
			}

			public void CloseDropDown()
			{
			}

			public void DropDownControl(Control control)
			{
			}

			public DialogResult ShowDialog(Form dialog)
			{
				return dialog.ShowDialog();
			}
		}
	}
}
