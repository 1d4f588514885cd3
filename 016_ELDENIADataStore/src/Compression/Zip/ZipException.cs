using System;

namespace ELDENIA.DataStore.Compression.Zip
{
	/// <summary>
	/// Thrown by the container's archive, for example on deleting an entry it does not hold.
	/// </summary>
	[Serializable]
	public class ZipException : ICSharpCode.SharpZipLib.Zip.ZipException
	{
		public ZipException(string message, Exception innerException) : base(message, innerException)
		{
		}
	}
}
