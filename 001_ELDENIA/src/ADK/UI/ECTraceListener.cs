using System;
using System.Diagnostics;
using System.Windows.Forms;

using ELDENIA.ADK.UI.ToolWindows;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// Writes log messages to a TraceControl.
    /// </summary>
    public class ECTraceListener : TraceListener
    {
        private TraceControl _LogTC;
        private string _MyName;
        private string _LogTxt = "";

        /// <summary>
        /// Constructor for ECTraceListener. Messages will be written to the given TraceControl.
        /// </summary>
        /// <param name="Name"></param>
        /// <param name="trace"></param>
        public ECTraceListener(string Name, TraceControl trace) : base(Name)
        {
            _MyName = Name;
            _LogTC = trace;
        }

        /// <summary>
        /// This function writes the given message to the Trace Window's internal buffer.
        /// </summary>
        /// <param name="message"></param>
        public override void Write(string message)
        {
            // add the message to the pane saved buffer
            if (_LogTC.IsToolVisible)
            {
                // Moving the caret to the end first makes the SelectedText assignment an append
                // rather than a replacement of whatever the user selected.
                _LogTC.TBLog.SelectionStart = _LogTC.TBLog.Text.Length;
                // If there are saved messages, append them to the new message and display them.
                _LogTC.TBLog.SelectedText = _LogTxt + message;

                // Above 300000 characters the pane keeps only the last 250000, so trimming happens
                // in 50000-character steps instead of on every write.
                if (_LogTC.TBLog.Text.Length > 300000)
                {
                    //flushBuffer
                    _LogTC.TBLog.Text = _LogTC.TBLog.Text.Substring(_LogTC.TBLog.Text.Length - 250000, 250000);
                }

                //get the last line feed (if there is one)
                int lasteol = 0;

                if (_LogTC.TBLog.Text.Length > 0)
                {
                    // LastIndexOf returns -1 when there is no line feed, and the ternary below
                    // maps that to position 0.
                    lasteol=_LogTC.TBLog.Text.LastIndexOf("\n");
                }
                //if the selection is at the end then we need to select up to the
                //prior end of line.
                if (lasteol == _LogTC.TBLog.Text.Length - 1 && lasteol > 0)
                {
                    // Text normally ends with "\r\n" from WriteLine, so the final line feed is
                    // skipped to land on the start of the last complete line, not past it.
                    lasteol = _LogTC.TBLog.Text.LastIndexOf("\n", lasteol - 1);
                }

                //scroll to show the inserted/updated line
                _LogTC.TBLog.SelectionStart = (lasteol >= 0) ? lasteol+1 : 0;
                _LogTC.TBLog.ScrollToCaret();

                // Start appending from the beginning again        
                _LogTxt = "";
            }
            else
            {
                // The hidden-pane buffer uses the same 300000/250000 limits, so at most about
                // 300000 characters wait to be flushed when the pane shows again.
                if (_LogTxt.Length > 300000)
                {
                    //flushBuffer
                    _LogTxt = _LogTxt.Substring(_LogTxt.Length - 250000, 250000);
                }
                // Append current message to the end of the saved buffer   
                _LogTxt += message;
            }
        }

        /// <summary>
        /// Override of the WriteLine method to get the timestamp in there.
        /// </summary>
        /// <param name="message"></param>
        public override void WriteLine(string message)
        {
            DateTime tick = DateTime.Now;
            // Produces a prefix such as "09:05:07:042 - " (hour, minute, second, millisecond), and
            // the "\r\n" ending is what the line-feed search in Write relies on.
            Write(String.Format("{1:00}:{2:00}:{3:00}:{4:000} - {0}\r\n", message, tick.Hour, tick.Minute, tick.Second, tick.Millisecond));
        }

        /// <summary>
        /// Call this function to start the logger running.
        /// </summary>
        public void StartLogging()
        {
            // Adding the same instance twice would register it twice and duplicate every message,
            // because nothing here checks for it.
            Trace.Listeners.Add(this);
        }

        /// <summary>
        /// This function stops the logger, in case you need it.
        /// </summary>
        public void StopLogging()
        {
            Trace.Listeners.Remove(this);
        }
    }
}
