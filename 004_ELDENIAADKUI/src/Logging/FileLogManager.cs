/*
 * Appends each logged item's message to a text file as items are added and empties the file when
 * the log is cleared, then passes either event on to the base manager. The file path is set
 * through OutputLogFile; a null or empty path leaves no file, which turns both file actions off.
 * Before each append the file is trimmed once it grows past OutputLogFileMaxSize. File errors are
 * passed to CReports.ReportError rather than thrown.
 */
using System;
using System.IO;

namespace ELDENIA.ADK.UI.Logging
{
    public class FileLogManager : ProxyLogManager
    {
        protected FileInfo m_OutputLogFile;
        /// <summary>
        /// The limit is in bytes and is compared with the file length before each write.
        /// </summary>
        protected long m_MaxLogSize = 1048576; // default = 1 MB

        public FileLogManager(string outputLogFile)
            : this(outputLogFile, null)
        {
        }
        public FileLogManager(string outputLogFile, IFilter filter)
        {
            m_filter = filter;
            this.OutputLogFile = outputLogFile;
        }

        public string OutputLogFile
        {
            get 
            { 
                return m_OutputLogFile.FullName; 
            }
            set
            {
                // Cleared first so that an invalid path, which makes the FileInfo constructor
                // throw, leaves file logging turned off rather than pointing at the previous file.
                m_OutputLogFile = null;
                if (value != null && value != "")
                {
                    try
                    {
                        m_OutputLogFile = new FileInfo(value);
                    }
                    catch (Exception ex)
                    {
                        CReports.ReportError(ex);
                    }
                }
            }
        }

        public long OutputLogFileMaxSize
        {
            get { return m_MaxLogSize; }
            set { m_MaxLogSize = value; }
        }

        /// <summary>
        /// write the loged items into the logfile
        /// </summary>
        protected override void OnItemAdded(ItemAddedArgs args)
        {
            if (m_OutputLogFile != null)
            {
                this.SaveToOutputLogFile(args.Items); // write the item messages into the logfile
            }

            base.OnItemAdded(args);
        }

        protected override void OnCleared(EventArgs args)
        {
            if (m_OutputLogFile != null)
            {
                try
                {
                    this.ResetLogFileFile();
                }
                catch (Exception ex)
                {
                    CReports.ReportError(ex);
                }
            }

            base.OnCleared(args);
        }

        protected virtual void SaveToOutputLogFile(LogItemBase[] logItems)
        {
            StreamWriter writer = null;
            try
            {
                // Trimming runs before the writer opens, so the file is rewritten while this
                // method holds no handle on it.
                CheckLogFileSize();
                writer = new StreamWriter(this.OutputLogFile, true);

                foreach (LogItemBase logItem in logItems)
                {
                    writer.WriteLine(logItem.Message);
                }
                writer.Flush();
            }
            catch (Exception ex)
            {
                CReports.ReportError(ex);
            }
            finally
            {
                if (writer != null)
                {
                    writer.Close();
                }
            }
        }

        protected void CheckLogFileSize()
        {
            m_OutputLogFile.Refresh();

            if (m_OutputLogFile.Exists && m_OutputLogFile.Length > this.OutputLogFileMaxSize)
            {
                // read the last 3/4 of the maximum log file size worth of data
                StreamReader reader = new StreamReader(this.OutputLogFile);
                // Worked example: with the 1 MB default (1048576) and a 1200000-byte file, the
                // seek lands at 1200000 - 786432 - 1 = 413567, so roughly the newest 768 KB is
                // kept.
                reader.BaseStream.Seek(reader.BaseStream.Length - (OutputLogFileMaxSize * 3 / 4) - 1, SeekOrigin.Begin);
                reader.ReadLine(); // read the first line to make it short one and not cut the message in the middle
                string appendToFile = reader.ReadToEnd();
                reader.Close();

                // write those data back to the log file
                StreamWriter writer = new StreamWriter(this.OutputLogFile);
                writer.Write(appendToFile);
                writer.Close();
            }
        }

        protected void ResetLogFileFile()
        {
            // Opening the file without append truncates it to zero length.
            StreamWriter writer = new StreamWriter(this.OutputLogFile);
            writer.Write("");
            writer.Close();
        }
    }
}
