/*
 * Shows a modal message with a check box and a row of buttons at the bottom right. ReportInfo
 * builds the form from the caller's check value, shows it, and then writes the box's final state
 * back through check. The buttons come from GetResults. Each one closes the form with its own
 * DialogResult, which ReportInfo returns.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ELDENIA.ADK.UI;

namespace ELDENIA.Arena.UI.Visualization.Dialogs
{
    /// <summary>
    /// A message with a check box under it: ReportInfo shows it and hands back the button pressed
    /// and, through check, whether the box was ticked.
    /// </summary>
    public class InfoFormWithCheckBox : Form
    {
        private Label m_text;
        private CheckBox m_check;

        private InfoFormWithCheckBox(string text, string checkText, InfoFormButtons buttons, bool check)
        {
            m_text = new Label();
            m_text.SetBounds(12, 12, 396, 80);
            m_text.Text = text;
            m_check = new CheckBox();
            m_check.SetBounds(12, 96, 396, 24);
            m_check.Text = checkText;
            m_check.Checked = check;
            Controls.Add(m_text);
            Controls.Add(m_check);

            // Buttons are placed from the right edge leftwards. With WinForms' default width of
            // 75, the first button is placed at x = 408 − 81 = 327, and the second at 246.
            int x = 408;
            foreach (DialogResult result in GetResults(buttons))
            {
                Button button = new Button();
                button.Text = result.ToString();
                button.DialogResult = result;
                x -= button.Width + 6;
                button.Location = new Point(x, 128);
                Controls.Add(button);
                // Only the first button placed becomes the CancelButton, while each button in turn
                // becomes the AcceptButton. So for Yes/No, No is Cancel and Yes is Accept. A lone
                // OK button is both.
                if (AcceptButton == null)
                    CancelButton = button;
                AcceptButton = button;
            }
            Text = Application.ProductName;
            ClientSize = new Size(420, 160);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }

        /// <summary>
        /// The buttons of the form, last one first (it is placed rightmost).
        /// </summary>
        private static DialogResult[] GetResults(InfoFormButtons buttons)
        {
            // Any value other than the two pairs gets only an OK button.
            switch (buttons)
            {
                case InfoFormButtons.bYesNo:
                    return new DialogResult[] { DialogResult.No, DialogResult.Yes };
                case InfoFormButtons.bOkCancel:
                    return new DialogResult[] { DialogResult.Cancel, DialogResult.OK };
                default:
                    return new DialogResult[] { DialogResult.OK };
            }
        }

        public static DialogResult ReportInfo(string text, string checkText, InfoFormButtons buttons, ReportIcon icon, ref bool check)
        {
            using (InfoFormWithCheckBox form = new InfoFormWithCheckBox(text, checkText, buttons, check))
            {
                DialogResult result = form.ShowDialog();
                // The box is read before the using block disposes the form, so the caller gets the
                // state the user left it in.
                check = form.m_check.Checked;
                return result;
            }
        }
    }
}
