/*
 * Provides a drop-down property-grid editor that edits a value in a borderless multiline TextBox
 * 100 pixels high. It writes the typed text back only when the original value was a string or
 * null.
 */
using System;

using System.Windows.Forms;
using System.Drawing.Design;
using System.ComponentModel;
using System.Drawing.Imaging;

namespace ELDENIA.ADK.UI.ToolWindows
{
	public class TextEditor : UITypeEditor
	{
		private System.Windows.Forms.Design.IWindowsFormsEditorService edSvc;
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{ 
			if (context != null && context.Instance != null && provider != null)
			{ 
				edSvc = (System.Windows.Forms.Design.IWindowsFormsEditorService)provider.GetService(typeof(System.Windows.Forms.Design.IWindowsFormsEditorService));
				if (edSvc != null) 
				{ 
					Control texteditor = new TextBox();
					if ( texteditor is TextBox )
					{
            TextBox tb = (TextBox) texteditor;
						tb.AutoSize = false;
						tb.Multiline = true;
            tb.BorderStyle = BorderStyle.None;
						tb.Height = 100;

						bool resultIsString = false;
						if ( value is string ) 
						{
              tb.Text = (string) value;
							resultIsString = true;
						}

						edSvc.DropDownControl(texteditor); 

						// A non-string value, such as an int, is returned unchanged even though
						// the box was shown. A string or null comes back as whatever text the box
						// holds, so a null value becomes a string.
						if (resultIsString || value == null)
							value = tb.Text;
					}



				} 
			} 
			return value;
		} 


		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{ 
			if (context != null && context.Instance != null) 
			{ 
				return UITypeEditorEditStyle.DropDown; 
			} 
			return base.GetEditStyle(context); 
		}


	}

}
