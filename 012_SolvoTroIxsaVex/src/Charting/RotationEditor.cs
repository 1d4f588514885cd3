using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Edits the cage's Rotation in a property grid dialog.
	/// </summary>
	public class RotationEditor : System.Drawing.Design.UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext pContext)
		{
			return UITypeEditorEditStyle.Modal;
		}

		public override object EditValue(ITypeDescriptorContext pContext, IServiceProvider pProvider, object pValue)
		{
			if (pValue == null || pProvider == null)
				return pValue;
			IWindowsFormsEditorService edSvc = (IWindowsFormsEditorService)pProvider.GetService(typeof(IWindowsFormsEditorService));
			if (edSvc != null)
			{
				PropertyGridForm wdlg = new PropertyGridForm();
				wdlg.context = pContext;
				wdlg.propertyGrid1.SelectedObject = pValue;
				// The grid edits pValue in place, so the designer is told of the change however
				// the dialog is closed.
				pContext.OnComponentChanging();
				edSvc.ShowDialog(wdlg);
				pContext.OnComponentChanged();
			}
			return pValue;
		}
	}
}
