/*
 * Prints the box's text as plain lines in its own font and in black. Print shows the print dialog
 * and starts the document only on OK. BeginPrint splits the text and resets the cursor, and each
 * PrintPage call draws lines from that cursor until the next line would cross the bottom margin.
 * The lines and the cursor are fields so they carry over from one page to the next.
 */
using System;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;

namespace TorvaZa.SolviTo.FTAManager.View
{
    /// <summary>
    /// A rich text box that can print its text, page by page, as a document of the given name.
    /// </summary>
    public class RichTextBoxPrintCtrl : RichTextBox
    {
        /// <summary>
        /// Text lines split at '\n', and the index of the next line to draw; BeginPrint resets
        /// both, so a second print starts from the top.
        /// </summary>
        private string[] printLines;
        private int printLine;

        public void Print(string documentName)
        {
            using (PrintDocument document = new PrintDocument())
            {
                document.DocumentName = documentName;
                document.BeginPrint += delegate { printLines = this.Text.Split('\n'); printLine = 0; };
                document.PrintPage += OnPrintPage;
                using (PrintDialog dialog = new PrintDialog())
                {
                    dialog.Document = document;
                    dialog.UseEXDialog = true;
                    if (dialog.ShowDialog(this) == DialogResult.OK)
                    {
                        document.Print();
                    }
                }
            }
        }

        private void OnPrintPage(object sender, PrintPageEventArgs e)
        {
            float y = e.MarginBounds.Top;
            float lineHeight = this.Font.GetHeight(e.Graphics);
            // A line is drawn only if all of it fits above the bottom margin: with 100 units
            // between the margins and 15-unit lines, six lines fit (90) and the seventh (105) goes
            // to the next page.
            while (printLine < printLines.Length && y + lineHeight <= e.MarginBounds.Bottom)
            {
                // Splitting at '\n' leaves the '\r' of "\r\n" endings on each line, so it is
                // trimmed before drawing.
                e.Graphics.DrawString(printLines[printLine].TrimEnd('\r'), this.Font, Brushes.Black, e.MarginBounds.Left, y);
                y += lineHeight;
                printLine++;
            }
            e.HasMorePages = printLine < printLines.Length;
        }
    }
}
