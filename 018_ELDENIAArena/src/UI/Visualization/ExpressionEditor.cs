/*
 * A modal property grid editor that opens a small dialog with a multi-line text box holding the
 * current value. The dialog has OK and Cancel buttons. The dialog is shown through the grid's
 * IWindowsFormsEditorService. Only OK returns the edited text; every other way of closing keeps
 * the old value.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// Edits a global variable's expression in a small dialog; OK hands the new text back.
    /// </summary>
    public class ExpressionEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            // Without a service provider or an editor service, no dialog can be shown, so the
            // value comes back unchanged.
            IWindowsFormsEditorService edSvc = provider == null ? null :
                (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
            if (edSvc == null)
                return value;

            using (Form dlg = new Form())
            {
                TextBox text = new TextBox();
                Button ok = new Button();
                Button cancel = new Button();
                text.Multiline = true;
                text.ScrollBars = ScrollBars.Vertical;
                // A value that is not a string leaves the box empty.
                text.Text = value as string;
                text.SetBounds(8, 8, 376, 120);
                ok.Text = "OK";
                ok.DialogResult = DialogResult.OK;
                ok.Location = new Point(228, 136);
                cancel.Text = "Cancel";
                cancel.DialogResult = DialogResult.Cancel;
                cancel.Location = new Point(309, 136);
                dlg.Text = "Expression";
                dlg.ClientSize = new Size(392, 168);
                dlg.FormBorderStyle = FormBorderStyle.FixedDialog;
                dlg.MaximizeBox = dlg.MinimizeBox = false;
                dlg.ShowInTaskbar = false;
                dlg.StartPosition = FormStartPosition.CenterParent;
                dlg.Controls.AddRange(new Control[] { text, ok, cancel });
                dlg.AcceptButton = ok;
                dlg.CancelButton = cancel;
                // Enter presses OK and Esc presses Cancel, because of the accept and cancel
                // buttons set above. The text is read inside the using block, before the form is
                // disposed.
                if (edSvc.ShowDialog(dlg) == DialogResult.OK)
                    return text.Text;
            }
            // Reached on Cancel or when the dialog is closed any other way, so the grid keeps the
            // original value.
            return value;
        }
    }
}
