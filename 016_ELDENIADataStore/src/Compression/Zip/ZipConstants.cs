namespace ELDENIA.DataStore.Compression.Zip
{
	/// <summary>
	/// The zip signatures the container tests a stream's first bytes against.
	/// </summary>
	public static class ZipConstants
	{
		public const int LocalHeaderSignature = ICSharpCode.SharpZipLib.Zip.ZipConstants.LocalHeaderSignature;
		public const int SpanningSignature = ICSharpCode.SharpZipLib.Zip.ZipConstants.SpanningSignature;
		public const int SpanningTempSignature = ICSharpCode.SharpZipLib.Zip.ZipConstants.SpanningTempSignature;
	}
}
