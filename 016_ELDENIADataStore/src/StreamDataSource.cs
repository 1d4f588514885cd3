using System.IO;
using ICSharpCode.SharpZipLib.Zip;

namespace ELDENIA.DataStore
{
	/// <summary>
	/// Hands a section's stream to the archive when it commits. The stream is read from its start,
	/// so a stream just written (such as the header) needs no rewinding by the caller.
	/// </summary>
	public class StreamDataSource : IStaticDataSource
	{
		private Stream m_stream;

		public StreamDataSource(Stream stream)
		{
			m_stream = stream;
		}

		public Stream GetSource()
		{
			if (m_stream.CanSeek)
				m_stream.Position = 0;
			return m_stream;
		}
	}
}
