/*
 * Shows the contents of dropped or pasted data as formatted diagnostic text in a rich text box.
 * Both TransferData entry points clear the box, write a bold header, pass the data to
 * TransferDataInternal, and then move the caret back to the top. TransferDataInternal walks each
 * format the data object reports and prints it according to its runtime type. The custom DataItem
 * format is handed to the string formatters further down. All bold or colored output goes through
 * AppendTextEx, which styles the range that was just appended.
 */
using System;
using System.Collections;
using System.Reflection;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using System.Text;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// Drop and paste target that renders the incoming data as readable text instead of storing it.
    /// </summary>
    public class DTORichTextBox : System.Windows.Forms.RichTextBox, IDataTargetControl
    {
        // Text formats.
        private Font _normalFont;
        /// <summary>
        /// Bold copy of the starting selection font, used for headers; it stays null when no
        /// selection font exists, and then AppendTextEx keeps the current font.
        /// </summary>
        private Font _nameFont;
        /// <summary>
        /// Captured from the initial selection so header text can be written in the default color.
        /// </summary>
        private Color _normalColor;
        private Color _nameColor;

        /// <summary>
        /// Default formatting is captured once from the empty box's selection, so later font or
        /// color changes to the control do not affect these fields.
        /// </summary>
        public DTORichTextBox()
        {
            // the Normal font
            this._normalFont = this.SelectionFont;
            // font for the names
            if (this.SelectionFont != null)
                this._nameFont = new Font(this.SelectionFont, FontStyle.Bold);
            // the normal color
            this._normalColor = this.SelectionColor;
            // color for the names
            this._nameColor = Color.DarkRed;
        }

        //---------------------------------------------
        // INTERFACE: IDataTargetControl implementation
        //---------------------------------------------
        #region IDataTargetControl Members

        /// <summary>
        /// The event is fired after the target has successfully consumed the dropped data.
        /// </summary>
        public event DTOContextChangedEventHandler TargetContextChanged;

        #endregion

        //---------------------------------------------
        // INTERFACE: IDataTargetItem implementation
        //---------------------------------------------
        #region IDataTargetItem Members

        /// <summary>
        /// Specifies which drag and drop operations the DataTarget Control supports
        /// </summary>
        /// <param name="data">DataObject</param>
        /// <returns>returns DragDropEffects object</returns>
        public DragDropEffects GetTargetEffects(IDataObject data)
        {
            // Copy is offered for every data object without looking at its formats.
            return DragDropEffects.Copy;
        }

        #endregion


        //--------------------------------
        // INTERFACE: IDataTarget implementation
        //--------------------------------
        #region IDataTarget Members
        /// <summary>
        /// Transfer the data that was dropped from the DataTranfer Object into the DataTargetControl
        /// </summary>
        /// <param name="e">DragEventArgs</param>
        public void TransferData(Object sender, DragEventArgs e)
        {
            // Layout is suspended while the box is rebuilt piece by piece, and resumed at the end.
            this.SuspendLayout();
            // Clearing first makes each drop replace the previous report rather than add to it.
            this.Text = "";

            this.AppendTextEx("DragDrop operation", _nameFont, _normalColor);
            this.AppendText(System.Environment.NewLine);

            // AllowedEffect is what the drag source permits; the effect that was actually chosen
            // is passed on below.
            this.AppendText("  SourceEffects: " + e.AllowedEffect.ToString());
            this.AppendText(System.Environment.NewLine);

            this.TransferDataInternal(new TransferDataDTArgs(e.Data, e.Effect));

            // Collapsing the selection at index 0 and scrolling to the caret shows the report from
            // its top.
            this.SelectionStart = 0;
            this.SelectionLength = 0;

            this.ScrollToCaret();
            this.ResumeLayout();
        }

        /// <summary>
        /// Clipboard counterpart of the drag-drop overload; it writes the transfer type instead of
        /// the source effects.
        /// </summary>
        public void TransferData(TransferDataDTArgs dt)
        {
            this.SuspendLayout();
            this.Text = "";

            this.AppendTextEx("Pasted from Clipboard:", _nameFont, _normalColor);
            this.AppendText(System.Environment.NewLine);

            this.AppendText("  TransferType: " + dt.TransferType.ToString());
            this.AppendText(System.Environment.NewLine);

            this.TransferDataInternal(dt);

            this.SelectionStart = 0;
            this.SelectionLength = 0;

            this.ScrollToCaret();
            this.ResumeLayout();
        }

        /// <summary>
        /// Appends a report after whatever text is already present; unlike the overloads, it
        /// neither clears the box nor scrolls.
        /// </summary>
        public void TransferDataInternal(TransferDataDTArgs dt)
        {
            try
            {
                Object pdata = dt.Data;
                IDataObject data = pdata as System.Windows.Forms.IDataObject;
                // When Data is not an IDataObject, this message replaces all the text, including
                // any header already written.
                if (data == null)
                {
                    this.Text = "Casting data to DataObject was not successful !!!";
                }
                else
                {
                    string[] dataFormats = data.GetFormats();

                    foreach (string curFormatName in dataFormats)
                    {
                        // Format names use the bold name font in dark red so they stand apart from
                        // the dumped values.
                        this.AppendTextEx(curFormatName, _nameFont, _nameColor);
                        this.AppendText("\r\n");

                        // format not supported by .NET
                        if (curFormatName == "EnhancedMetafile")
                        {
                            this.AppendTextEx("The data format isn't compatible with .NET's DataFormats.EnhancedMetafile,\r\nthis applies for both .NET Framework 1.1 and 2.0; but .NET 1.1 it's not throwing exception,\r\nthe return value is undefined.\r\n",
                                Color.Red);
                            this.AppendTextEx("The data format is ignored for the reason that it is causing .NET 4.0 to raise FatalExecutionEngineError.\r\n", Color.Red);

                            object pqdata = null;
                            // Adding a string to a null object reference yields that string, so
                            // pqdata holds a string and the cast below succeeds.
                            pqdata += "Additional Information: The runtime has encountered a fatal error. The address of the error was at 0x7920f488, on thread 0xa3c. The error code is 0xc0000005. This error may be a bug in the CLR or in the unsafe or non-verifiable portions of user code. Common sources of this bug include user marshaling errors for COM-interop or PInvoke, which may corrupt the stack.";

                            this.AppendTextEx((string)pqdata, Color.Red);
                            this.AppendText("\r\n");

                            continue;
                        }

                        // Each format has its own try block, so a format whose GetData or printing
                        // throws shows its exception, and the remaining formats are still listed.
                        try
                        {
                            object data_ = data.GetData(curFormatName);

                            // For the custom format the whole data object, not data_, is decoded
                            // into DataItems by DtoHelper.
                            if (curFormatName == DtoHelper.FormatName)
                            {
                                this.AppendEcDataObjectToString(DtoHelper.DataItemsFromDataObject(data));
                            }
                            else if (data_ is string[])
                            {
                                // This line prints the array's type name, followed by the count
                                // and then one element per line.
                                this.AppendText(data_.ToString() + System.Environment.NewLine);
                                string[] opString = data_ as string[];
                                this.AppendText("Count = " + opString.Length.ToString() + System.Environment.NewLine);
                                if (opString != null)
                                {
                                    foreach (string curElement in opString)
                                        this.AppendText(curElement + System.Environment.NewLine);
                                }
                            }
                            else if (data_ is Stream)
                            {
                                this.AppendTextEx(data_.ToString() + System.Environment.NewLine, Color.Blue);
                                // StreamReader reads with its default encoding, and closing the
                                // reader also closes the underlying stream.
                                StreamReader sr = new StreamReader((Stream)data_);
                                this.AppendText(sr.ReadToEnd());
                                sr.Close();
                            }
                            else if (data_ != null)
                            {
                                // default string output
                                this.AppendText(data_.ToString());
                            }
                            else
                            {
                                // NULL string
                                this.AppendTextEx("null", Color.Blue);
                            }
                        }
                        catch (Exception e)
                        {
                            // Only the exception message is shown, which keeps the per-format
                            // report short.
                            this.AppendTextEx(" -- Exception: " + e.Message, Color.Red);
                        }

                        // Blank line that separates one format's output from the next.
                        this.AppendText("\r\n");

                    } // end foreach (string curDataFormatName ...
                }
            }
            catch (Exception e)
            {
                // Failures outside the per-format handling, such as a throwing GetFormats, go to
                // CReports instead of appearing in the box.
                CReports.ReportError(this, e);
            }
        }
        #endregion

        /// <summary>
        /// Items are numbered from zero, so the first is headed DataItem[0]. An item whose
        /// formatting throws gets the exception message under its header, and the loop continues.
        /// </summary>
        private void AppendEcDataObjectToString(DataItem[] dataItems)
        {
            int i = 0;

            foreach (DataItem curDataItem in dataItems)
            {
                this.AppendTextEx(
                    System.Environment.NewLine + "DataItem[" + Convert.ToString(i++) + "]",
                    _nameFont,
                    _normalColor);
                this.AppendText("\r\n");

                try
                {
                    this.AppendText(EcDataItemToString(curDataItem));
                }
                catch (Exception e)
                {
                    this.AppendText("\r\n -- Exception: " + e.Message + "\r\n");
                }

            }
        }

        /// <summary>
        /// Builds the same item listing as RTF: a fixed header, one block per item, and a closing
        /// brace that balances the header's opening group. The result is shown in a message box
        /// before it is returned.
        /// </summary>
        private string EcDataObjectToRtf(DataItem[] dataItems)
        {
            string rtf = @"{\rtf1\ansi\ansicpg1250\deff0\deflang1029{\fonttbl{\f0\fnil\fcharset238 Microsoft Sans Serif;}}
\viewkind4\uc1\pard\f0\fs17\par";

            int i = 0;

            foreach (DataItem curDataItem in dataItems)
            {
                rtf += @"\b item index: \b0 " + Convert.ToString(i++) + @"\par ";

                try
                {
                    rtf += EcDataItemToRtfElement(curDataItem);
                }
                catch (Exception e)
                {
                    rtf += @"\par \b -- Exception: " + e.Message + @"\b0 \par ";
                }
            }

            rtf += "}";
            
            System.Windows.Forms.MessageBox.Show(rtf);
            return rtf;
        }

        private string EcDataItemToRtfElement(DataItem dataItem)
        {
            string rtf = "";

            rtf += @"\b ClassName: \b0 " + dataItem.FullClassName + @"\par ";
            rtf += @"\b PackageID: \b0 " + dataItem.PackageID + @"\par ";
            rtf += @"\b DocumentPath: \b0 " + dataItem.DocumentPath + @"\par ";
            rtf += @"\b InstanceID: \b0 " + dataItem.InstanceID + @"\par ";
            rtf += @"\b SourceEffects: \b0 " + dataItem.SourceEffects.ToString() + @"\par ";
            // RequestedOperation is read through reflection, including non-public properties. If
            // no such property exists, GetProperty returns null and this line throws, which the
            // caller's per-item catch reports.
            rtf += @"\b RequestedOperation: \b0 " +
                dataItem.GetType().GetProperty("RequestedOperation",
                    System.Reflection.BindingFlags.Public |
                    System.Reflection.BindingFlags.Instance |
                    BindingFlags.NonPublic).
                    GetValue(dataItem, null).ToString() + @"\par ";
            
            rtf += @"\b DataType: \b0 " + dataItem.DataType.ToString() + @"\par ";
            rtf += @"\b Data: \b0 \par " + dataItem.Data + @"\par ";
            
            rtf += @"\b Tags: \b0 ";
            try
            {
                // A null Tags collection prints <null>. A tag with a null value throws inside the
                // loop, and the catch appends the message after any tags already written.
                if (dataItem.Tags != null)
                {
                    foreach (DictionaryEntry curDExEntry in dataItem.Tags)
                        rtf += @"  " +
                            curDExEntry.Key.ToString() + ": " +
                            curDExEntry.Value.ToString() + "\r\n";
                }
                else
                    rtf += @"<null>" + "\r\n";
            }
            catch (Exception e)
            {
                rtf += @"\par -- Exception: " + e.Message + @"\par";
            }

            return rtf;
        }

        /// <summary>
        /// Plain-text form of one item: identity fields, then tags, then a description of Data. The
        /// tag and data sections each have their own catch, so a failure in one still leaves the
        /// other in the output.
        /// </summary>
        private string EcDataItemToString(DataItem dataItem)
        {
            string itemstring = "";

            itemstring += "ClassName: "     + dataItem.FullClassName            + System.Environment.NewLine;
            itemstring += "PackageID: "     + dataItem.PackageID                + System.Environment.NewLine;
            itemstring += "DocumentPath: "  + dataItem.DocumentPath             + System.Environment.NewLine;
            itemstring += "InstanceID: "    + dataItem.InstanceID               + System.Environment.NewLine;
            itemstring += "SourceEffects: " + dataItem.SourceEffects.ToString() + System.Environment.NewLine;
            // Same reflection lookup as in the RTF form; a missing property throws out of this
            // method.
            itemstring += "RequestedOperation: " + 
                dataItem.GetType().GetProperty("RequestedOperation",
                    System.Reflection.BindingFlags.Public | 
                    System.Reflection.BindingFlags.Instance | 
                    BindingFlags.NonPublic).
                    GetValue(dataItem, null).ToString() + System.Environment.NewLine;
            
            itemstring += "DataType: "      + dataItem.DataType.ToString() + System.Environment.NewLine;

            // get tags ...
            try
            {
                if (dataItem.Tags != null)
                {
                    itemstring += "Tags:" + System.Environment.NewLine;

                    // SortedList enumerates in key order, so tags appear sorted by key whatever
                    // order they were added in.
                    SortedList sl = dataItem.Tags;

                    foreach (DictionaryEntry curDExEntry in sl)
                        itemstring += "  - '" +
                            curDExEntry.Key.ToString() + "' -> '" +
                            curDExEntry.Value.ToString() + "'" +
                            System.Environment.NewLine;
                }
            }
            catch (System.Exception e)
            {
                itemstring += System.Environment.NewLine + " -- Exception: " + e.Message + "\r\n";
            }

            // and now the data ...

            itemstring += "Data:" + System.Environment.NewLine;
            {
                try
                {
                    // A null Data makes GetType throw, so the output shows the exception message
                    // instead of a type name.
                    itemstring += dataItem.Data.GetType().FullName + System.Environment.NewLine;

                    // determine if data is of type Stream
                    if (dataItem.Data is System.IO.MemoryStream)
                    {
                        System.IO.MemoryStream dms = (System.IO.MemoryStream)dataItem.Data;
                        itemstring += " -- CanRead: " + Convert.ToString(dms.CanRead) + System.Environment.NewLine;
                        itemstring += " -- CanSeek: " + Convert.ToString(dms.CanSeek) + System.Environment.NewLine;
                        itemstring += " -- CanWrite: " + Convert.ToString(dms.CanWrite) + System.Environment.NewLine;
                        itemstring += " -- Capacity: " + Convert.ToString(dms.Capacity) + System.Environment.NewLine;
                        itemstring += " -- Length: " + Convert.ToString(dms.Length) + System.Environment.NewLine;
                        itemstring += " -- Position: " + Convert.ToString(dms.Position) + System.Environment.NewLine;

                        // The stream's underlying buffer is decoded as ASCII without regard to
                        // Position, so the text starts at the beginning of the buffer.
                        itemstring += System.Text.Encoding.ASCII.GetString(dms.GetBuffer());
                        itemstring += System.Environment.NewLine;
                    }
                    else if (dataItem.Data is string)
                    {
                        itemstring += (string)dataItem.Data;
                    }
                    itemstring += System.Environment.NewLine;
                }
                catch (System.Exception e)
                {
                    itemstring += System.Environment.NewLine + " -- Exception: " + e.Message + System.Environment.NewLine;
                }

                itemstring += System.Environment.NewLine;
            }

            return itemstring;
        }

        /// <summary>
        /// Colors the appended text while leaving the font unchanged.
        /// </summary>
        private void AppendTextEx(string text, Color color)
        {
            this.AppendTextEx(text, null, color);
        }

        /// <summary>
        /// Appends text, selects and styles the new range, and then collapses the selection.
        /// </summary>
        private void AppendTextEx(string text, Font font, Color color)
        {
            // select start index
            int selStart = this.Text.Length;
            // Example: with 10 characters present and "abc" appended, selStart becomes 9 and
            // selEnd 13, so four characters are styled, including the last one that was already
            // there. In an empty box the range starts at 0.
            if (selStart > 0)
                selStart--;

            // set caret position
            this.AppendText(text);

            // extract range
            int selEnd = this.Text.Length;

            // do selection
            this.SelectionStart = selStart;
            this.SelectionLength = selEnd - selStart;

            // use appropriate font
            if (font != null)
                this.SelectionFont = font;
            // The color is always applied; the font only when one is given.
            this.SelectionColor = color;

            // set caret position
            this.SelectionLength = 0;
        }
    }
}
