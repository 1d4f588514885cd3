namespace ELDENIA.DataStore.Compression.Core
{
	/// <summary>
	/// Handler of the archive's progress reports (Container.SaveProgress).
	/// </summary>
	public delegate void ProgressHandler(object sender, ICSharpCode.SharpZipLib.Core.ProgressEventArgs e);
}
