/*
 * Flattens a list of ordered key/value sets into plain text in the print control and sends it to
 * the printer, and shows a warning box if printing throws.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Text;
using System.Windows.Forms;

namespace TorvaZa.SolviTo.FTAManager.View
{
    /// <summary>
    /// Writes an introduction and one block of "key: value" lines per entry into the rich text
    /// box, then prints it.
    /// </summary>
    internal class KeyValuePrinter
    {
        private string documentName;
        private RichTextBoxPrintCtrl richText;

        public KeyValuePrinter(string documentName, RichTextBoxPrintCtrl richText)
        {
            this.documentName = documentName;
            this.richText = richText;
        }

        /// <summary>
        /// Each dictionary becomes one block of "key: value" lines in its insertion order, followed
        /// by a blank line, so an empty list prints only the introduction.
        /// </summary>
        public void Print(List<OrderedDictionary> pairsList, string intro)
        {
            StringBuilder text = new StringBuilder();
            text.Append(intro).Append("\n\n");
            foreach (OrderedDictionary pairs in pairsList)
            {
                foreach (DictionaryEntry pair in pairs)
                {
                    text.AppendFormat("{0}: {1}\n", pair.Key, pair.Value);
                }
                text.Append("\n");
            }
            richText.Text = text.ToString();
            try
            {
                richText.Print(documentName);
            }
            catch (Exception e)
            {
                // The message box is owned by the rich text box and titled with the document name.
                MessageBox.Show(richText, e.Message, documentName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
    }
}
