using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Tells that a playback file has been loaded.
    /// </summary>
    public class LoadedEventArgs : EventArgs
    {
        private string m_file;

        public LoadedEventArgs(string file)
        {
            m_file = file;
        }

        public string File
        {
            get { return m_file; }
        }
    }
}
