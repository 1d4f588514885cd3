/*
 * Drives the diagnostics reader against the two loopback log services of the shared LogServices
 * fixture, checking how it merges both machines' records by time and moves through them. Each test
 * binds a fresh reader, sets a direction or position, and pulls records one at a time through
 * Read. By time the five records run Service started, WFCU has started, Licence server slow, No
 * control file, Activated.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using WelraRix.SolviTo.Diagnostics.PIA;
using Xunit;

namespace WelraRix.SolviTo.Diagnostics.Reader.Tests
{
	public class CRNADiagnosticReaderTests : IClassFixture<LogServices>
	{
		const string TwoMachines = @"<Source><Logs><Log>127.0.0.1\FTDiag</Log><Log>127.0.0.2\FTDiag</Log></Logs></Source>";

		/// <summary>
		/// Fetches up to count records one by one and returns their text; a COMException with error
		/// code 1 is taken as the end, recorded as "&lt;end&gt;", and stops the loop, so the list
		/// is shorter than count once the end is reached.
		/// </summary>
		static List<string> Read(CRNADiagnosticReader reader, int count)
		{
			List<string> texts = new List<string>();
			for (int i = 0; i < count; i++)
			{
				object item, text;
				uint fetched;
				try
				{
					reader.RemoteNext(1, out item, out fetched);
				}
				catch (COMException e) when (e.ErrorCode == 1)
				{
					texts.Add("<end>");
					break;
				}
				((IRNADiagnosticLogItemEx)item).GetParam("text", out text);
				texts.Add((string)text);
			}
			return texts;
		}

		/// <summary>
		/// xUnit builds one LogServices for the whole class and passes it here, so the services are
		/// already running before any test, and the body needs nothing.
		/// </summary>
		public CRNADiagnosticReaderTests(LogServices services)
		{
		}

		[Fact]
		public void ReadsTwoMachinesBackwardForwardSkipsResetsAndExports()
		{
			CRNADiagnosticReader reader = new CRNADiagnosticReader();
			reader.Bind(TwoMachines, null, 1033);

			reader.SetDirection(RNADiagnosticDirection.rnaFIRST);
			Assert.Equal(new[] { "Activated 2.5 seats", "No control file", "Licence server slow" }, Read(reader, 3));

			// With rnaFIRST the records came newest first; switching to rnaLATEST returns the last
			// record read again and then moves toward newer ones, so Skip(1) passes over No
			// control file.
			reader.SetDirection(RNADiagnosticDirection.rnaLATEST);
			Assert.Equal(new[] { "Licence server slow" }, Read(reader, 1));
			reader.Skip(1);
			Assert.Equal(new[] { "Activated 2.5 seats", "<end>" }, Read(reader, 5));

			reader.Reset();
			reader.SetExport(1);
			// After Reset the reader sits past the newest record; the offset of -5 moves back over
			// all five records, and reading then runs oldest to newest.
			reader.SetPosition(RNADiagnosticPosition.rnaEND, -5);
			Assert.Equal(new[] { "Service started", "WFCU has started", "Licence server slow", "No control file", "Activated 2.5 seats", "<end>" },
				Read(reader, 10));
		}

		[Fact]
		public void StartsAtTheEndAndAPositionOffsetMovesBackFromIt()
		{
			CRNADiagnosticReader reader = new CRNADiagnosticReader();
			reader.Bind(TwoMachines, null, 1033);
			Assert.Equal(new[] { "<end>" }, Read(reader, 1));

			reader.SetPosition(RNADiagnosticPosition.rnaEND, -2);
			Assert.Equal(new[] { "No control file", "Activated 2.5 seats", "<end>" }, Read(reader, 5));

			reader.Reset();
			reader.SetDirection(RNADiagnosticDirection.rnaFIRST);
			Assert.Equal(new[] { "Activated 2.5 seats" }, Read(reader, 1));
		}

		[Fact]
		public void AnOffsetPastTheFirstRecordStopsThereAndKeepsTheDirection()
		{
			CRNADiagnosticReader reader = new CRNADiagnosticReader();
			reader.Bind(TwoMachines, null, 1033);
			reader.SetPosition(RNADiagnosticPosition.rnaEND, -10);
			Assert.Equal(new[] { "Service started", "WFCU has started", "Licence server slow", "No control file", "Activated 2.5 seats", "<end>" },
				Read(reader, 10));
		}

		[Fact]
		public void FilterAndLocaleGoToTheService()
		{
			CRNADiagnosticReader reader = new CRNADiagnosticReader();
			reader.Bind(@"<Source><Logs><Log>127.0.0.1\FTDiag</Log></Logs></Source>", "seats", 1031);
			reader.SetDirection(RNADiagnosticDirection.rnaFIRST);
			// Locale 1031 formats the n2.5 parameter with a decimal comma, and with the seats
			// filter only that record comes back.
			Assert.Equal(new[] { "Activated 2,5 seats", "<end>" }, Read(reader, 5));
		}

		[Fact]
		public void AMachineWhoseServiceIsDownOrAnUnknownLogFailsTheRead()
		{
			CRNADiagnosticReader reader = new CRNADiagnosticReader();
			reader.Bind(@"<Source><Logs><Log>127.0.0.1\FTDiag</Log><Log>127.0.0.3\FTDiag</Log><Log>127.0.0.2\Other</Log></Logs></Source>", null, 1033);
			reader.SetDirection(RNADiagnosticDirection.rnaFIRST);
			COMException e = Assert.Throws<COMException>(() => Read(reader, 1));
			Assert.Equal(HRESULTCode.E_FAIL, e.ErrorCode);
			Assert.Equal("Unable to read message from the following computers: 127.0.0.3, 127.0.0.2", e.Message);

			Assert.Equal(HRESULTCode.E_ABORT, Assert.Throws<COMException>(() => reader.Bind(null, null, 1033)).ErrorCode);
		}
	}
}
