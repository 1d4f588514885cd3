namespace ELDENIA.DataStore.Compression.Zip.Compression.Streams
{
	/// <summary>
	/// Reads little-endian values from the start of a stream (the container's zip check).
	/// </summary>
	public class InflaterInputBuffer : ICSharpCode.SharpZipLib.Zip.Compression.Streams.InflaterInputBuffer
	{
		public InflaterInputBuffer(System.IO.Stream stream) : base(stream)
		{
		}
	}
}
