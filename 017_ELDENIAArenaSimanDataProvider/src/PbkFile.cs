/*
 * Defines the reader contract shared by the text and binary playback readers. Dispose only calls
 * Close, so a using block closes the underlying reader, and ReadLine skips one line through
 * ReadLines.
 */
using System;

namespace ELDENIA.Arena.SimanDataProvider
{
    public abstract class PbkFile : IDisposable
    {
        public abstract  void Close();
        public abstract  string ReadString();
        public abstract  int ReadInt();
        public abstract  double ReadDouble();
        public abstract  bool ReadBool();
        public abstract  void ReadLines(int numlines);

        #region IDisposable Members

        public void Dispose()
        {
            Close();
        }

        #endregion

        public void ReadLine()
        {
            ReadLines(1);
        }
    }
}
