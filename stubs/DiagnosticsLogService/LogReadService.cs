// Stand-in for the diagnostics log service's reader endpoint: answers RetreiveRecords from the records file it was
// started with. The file's name without extension is the log's name; records are taken in time order, kept when
// their text holds the session's filter, their text formatted with their arguments in the session's locale.
// Blank lines and lines starting with '#' are no records.
// The session's cursor stands between records (a forward read returns the records after it, a backward read those
// before it, newest first, and it moves past what was returned); a new session starts at the end of the log.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using WelraRix.SolviTo.Diagnostics.PIA;
using WelraRix.SolviTo.Diagnostics.ReaderLib;

namespace WelraRix.SolviTo.Diagnostics.Service
{
	public class LogReadService : MarshalByRefObject, IRNADiagnosticReadService
	{
		internal static string RecordsFile;

		public override object InitializeLifetimeService()
		{
			return null;
		}

		public ArrayList RetreiveRecords(ref SessionID id, int eDir, int ePos, int nOffset, int nSamplesRequested)
		{
			string logName = Path.GetFileNameWithoutExtension(RecordsFile);
			if (!string.Equals(id.LogName, logName, StringComparison.OrdinalIgnoreCase))
				throw new ArgumentException("No log named " + id.LogName + " on this computer");

			string filter = id.Filter;
			List<RNADiagnosticLogItemClass> records = new List<RNADiagnosticLogItemClass>();
			foreach (string line in File.ReadAllLines(RecordsFile, Encoding.UTF8))
			{
				if (line.Trim().Length == 0 || line.StartsWith("#"))
					continue;
				RNADiagnosticLogItemClass item = new RNADiagnosticLogItemClass();
				item.FromLine(line);
				if (string.IsNullOrEmpty(filter) || (item.Text ?? "").IndexOf(filter, StringComparison.OrdinalIgnoreCase) >= 0)
					records.Add(item);
			}
			records = records.OrderBy(r => r.Time).ToList();

			CultureInfo culture = id.LCID == 0 ? CultureInfo.InvariantCulture : new CultureInfo(id.LCID);
			int step = eDir == (int)RNADiagnosticDirection.rnaLATEST ? 1 : -1;
			int cursor = ePos == (int)RNADiagnosticPosition.rnaEND || id.Cursor < 0 ? records.Count : Math.Min(id.Cursor, records.Count);
			cursor = Math.Max(0, Math.Min(records.Count, cursor + step * nOffset));

			ArrayList result = new ArrayList();
			for (int i = step > 0 ? cursor : cursor - 1; i >= 0 && i < records.Count && result.Count < nSamplesRequested; i += step)
			{
				RNADiagnosticLogItemClass item = records[i];
				if (item.Args.Length > 0 && item.Text != null)
				{
					try { item.Text = string.Format(culture, item.Text, item.Args); }
					catch (FormatException) { }
				}
				result.Add(Encoding.UTF8.GetBytes(item.ToLine()));
				cursor = step > 0 ? i + 1 : i;
			}
			id.Cursor = cursor;
			return result;
		}
	}
}
