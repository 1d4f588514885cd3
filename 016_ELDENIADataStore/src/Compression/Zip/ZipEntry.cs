namespace ELDENIA.DataStore.Compression.Zip
{
	/// <summary>
	/// An entry of the container's archive, as ZipFile.GetEntry hands it out.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class ZipEntry : ICSharpCode.SharpZipLib.Zip.ZipEntry
	{
		public ZipEntry(ICSharpCode.SharpZipLib.Zip.ZipEntry entry) : base(entry)
		{
		}
	}
}
