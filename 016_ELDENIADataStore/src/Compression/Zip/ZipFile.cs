using System.Collections.Generic;
using ELDENIA.DataStore.Compression.Core;

namespace ELDENIA.DataStore.Compression.Zip
{
	/// <summary>
	/// The container's zip archive: the SharpZipLib archive, plus the sized Add, the progress
	/// event and the store's own entry and exception types that the container uses.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class ZipFile : ICSharpCode.SharpZipLib.Zip.ZipFile
	{
		private List<KeyValuePair<string, long>> m_added = new List<KeyValuePair<string, long>>();

		public ZipFile(System.IO.Stream stream) : base(stream)
		{
		}

		/// <summary>
		/// Raised after a commit, once for each entry it wrote, with the bytes written so far.
		/// </summary>
		public event ProgressHandler UpdateProgress;

		/// <summary>
		/// Adds or replaces the entry; size is the byte count the progress reports count with.
		/// </summary>
		public void Add(ICSharpCode.SharpZipLib.Zip.IStaticDataSource dataSource, string entryName, long size)
		{
			Add(dataSource, entryName);
			m_added.Add(new KeyValuePair<string, long>(entryName, size));
		}

		public new bool Delete(string fileName)
		{
			try
			{
				return base.Delete(fileName);
			}
			catch (ICSharpCode.SharpZipLib.Zip.ZipException e)
			{
				throw new ZipException(e.Message, e);
			}
		}

		public new ZipEntry GetEntry(string name)
		{
			ICSharpCode.SharpZipLib.Zip.ZipEntry entry = base.GetEntry(name);
			return (entry != null) ? new ZipEntry(entry) : null;
		}

		public new void CommitUpdate()
		{
			base.CommitUpdate();

			List<KeyValuePair<string, long>> added = m_added;
			m_added = new List<KeyValuePair<string, long>>();
			long target = 0, processed = 0;
			foreach (KeyValuePair<string, long> item in added) target += item.Value;
			foreach (KeyValuePair<string, long> item in added)
			{
				processed += item.Value;
				if (UpdateProgress != null)
					UpdateProgress(this, new ICSharpCode.SharpZipLib.Core.ProgressEventArgs(item.Key, processed, target));
			}
		}
	}
}
