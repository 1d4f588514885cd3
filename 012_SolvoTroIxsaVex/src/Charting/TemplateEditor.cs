using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Windows.Forms.Design;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Template editor.
	/// </summary>
	public class TemplateEditor:UITypeEditor
	{
		/// <remarks>
		/// Constructor.
		/// </remarks>
		public TemplateEditor()
		{
		}

		/// <summary>
		/// Gets the editor style. This is a modal dialog box.
		/// </summary>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context) 
		{
			// Without a context instance the base style applies, so the grid shows no edit button.
			if (context != null && context.Instance != null)
				return UITypeEditorEditStyle.Modal;
			return base.GetEditStyle(context);
		}

		/// <summary>
		/// Modifies the EditValue method to include support for template editing.
		/// </summary>
		public override Object EditValue(ITypeDescriptorContext context, IServiceProvider provider, Object value) 
		{
			IWindowsFormsEditorService edSvc = null;

			if (context != null && context.Instance != null && provider != null) 
			{
				edSvc = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
				if (edSvc != null) 
				{
					// The value has to be a Template, or this cast throws. The dialog works on the
					// template's Chart.
					Template template = (Template)value;
					TemplateDialog dlg = new TemplateDialog(template.Chart);
					edSvc.ShowDialog(dlg);
				}
			}
			// The same object is always returned; any change happens on the chart, not in the
			// property value.
			return value;
		}
	}
}
