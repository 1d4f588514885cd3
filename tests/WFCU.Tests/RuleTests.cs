/*
 * Tests the utility's pieces in process rather than through a run: switch parsing in OptionsMgr,
 * path resolution and validation in WFCUHelpers.ValidateAndLocalize, merging in
 * FormMasterControlFile, and the DCOM anonymous rights. Switch rejections are identified by the
 * resource ID of the newest event in the global EventMgr, so each check must follow the call that
 * raised it. The path test sets an environment variable, a registry key and a temp folder, and
 * removes all three in its finally block.
 */
using System;
using System.Collections;
using System.IO;
using System.Xml;
using Microsoft.Win32;
using SolviTo.WFCU;
using SolviTo.WFCU.Utility;
using Xunit;

namespace WFCU.Tests
{
	public class RuleTests
	{
		/// <summary>
		/// Events pile up in the global list, so the last one belongs to the most recent failing
		/// call. An empty list makes the index -1 and the ArrayList indexer throws.
		/// </summary>
		static string LastEvent()
		{
			ArrayList events = EventMgr.GlobalInstance.Events;
			return ((Event)events[events.Count - 1]).sResourceID;
		}

		[Fact]
		public void SwitchesAreParsedAndTheirConflictsRejected()
		{
			string dir = Path.GetTempPath();
			OptionsMgr options = new OptionsMgr();
			// Switch letters are stored in upper case (-i is read back as I), and a switch that
			// takes no argument maps to "".
			Assert.True(options.BuildSwitches(new[] { "-i", "a.wfcu", "-S", "-F", "2" }));
			Assert.True(options.VerifySwitches());
			Assert.Equal("a.wfcu", options["I"]);
			Assert.Equal("", options["S"]);

			// BuildSwitches alone catches a repeated switch, an unknown letter and an argument
			// without a dash, and reports each through LastError. A switch placed where an
			// argument is expected raises ERR_OPTIONS_NOARG instead.
			Assert.False(options.BuildSwitches(new[] { "-I", "a", "-I", "b" }));
			Assert.Equal(SwitchFactory.ErrorEnum.DuplicateSwitch, options.LastError);
			Assert.False(options.BuildSwitches(new[] { "-X" }));
			Assert.Equal(SwitchFactory.ErrorEnum.BadSwitch, options.LastError);
			Assert.False(options.BuildSwitches(new[] { "S" }));
			Assert.Equal(SwitchFactory.ErrorEnum.MalFormedSwitch, options.LastError);
			Assert.False(options.BuildSwitches(new[] { "-I", "-S" }));
			Assert.Equal("ERR_OPTIONS_NOARG", LastEvent());

			// Each set pairs with the reason at the same index. Only the first, -I with nothing
			// after it, fails in BuildSwitches. The others parse and then fail in VerifySwitches:
			// -I with -G conflict, -B alone lacks the switch it depends on, -F accepts 1 and 2 but
			// not 3, and the list file and the folder do not exist.
			string[][] rejected = {
				new[] { "-I" }, new[] { "-I", "a", "-G", dir }, new[] { "-B", dir }, new[] { "-F", "3" },
				new[] { "-M", Path.Combine(dir, "no-such-list.txt") }, new[] { "-G", Path.Combine(dir, "no-such-folder") } };
			string[] reasons = { "ERR_OPTIONS_INVALIDARG", "ERR_OPTIONS_CONFLICT", "ERR_OPTIONS_DEPSWMISSREQSW", "ERR_OPTIONS_F",
				"ERR_OPTIONS_FILE", "ERR_OPTIONS_DIR" };
			for (int i = 0; i < rejected.Length; i++)
			{
				Assert.Equal(i > 0, options.BuildSwitches(rejected[i]));
				Assert.False(options.VerifySwitches());
				Assert.Equal(reasons[i], LastEvent());
			}
		}

		/// <summary>
		/// Makes an empty file, creating its folders first.
		/// </summary>
		static void Touch(string path)
		{
			Directory.CreateDirectory(Path.GetDirectoryName(path));
			File.WriteAllText(path, "");
		}

		[Fact]
		public void EachTreatAsResolvesItsPath()
		{
			// A fresh folder per run keeps repeated runs from finding each other's files.
			string root = Path.Combine(Path.GetTempPath(), "wfcu-paths-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(Path.Combine(root, "base"));
			// With SHELL32_STANDIN_ROOT set, tokens such as %programfiles% and %windows% resolve
			// under root, as the expected paths below show.
			Environment.SetEnvironmentVariable("SHELL32_STANDIN_ROOT", root);
			// The code joins with backslashes: folders under MONO_IOMAP=all, plain name characters without it.
			Touch(Path.Combine(root, "Program Files\\App\\shell.exe"));
			Touch(Path.Combine(root, "base\\rel.exe"));
			Touch(Path.Combine(root, "Windows\\sub.exe"));
			File.WriteAllText(Path.Combine(root, "abs.exe"), "");
			using (RegistryKey k = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\WFCUTests"))
			{
				// Exe holds a full file path. Folder holds a token that must itself be expanded.
				k.SetValue("Exe", Path.Combine(root, "abs.exe"));
				k.SetValue("Folder", "%windows%");
			}
			// -B sets the base folder that relFilePath entries are joined to.
			OptionsMgr.GlobalInstance.BuildSwitches(new[] { "-B", Path.Combine(root, "base") });
			string file = Path.Combine(root, "paths.wfcu");
			// Seven entries: an absolute file, a token path, a registry value naming a file, a
			// missing registry value, a missing file, a relative file under the -B base, and a
			// relative file under a folder read from the registry.
			File.WriteAllText(file, "<FirewallConfig xmlns='urn://www.solvito.net/schema/2004/WFCU'><ProcessExceptionList>" +
				"<ProcessException pathName='" + Path.Combine(root, "abs.exe") + "' treatAs='absFilePath'/>" +
				"<ProcessException pathName='%programfiles%\\App\\shell.exe' treatAs='absFilePath'/>" +
				"<ProcessException pathName='HKLM\\SOFTWARE\\WFCUTests:Exe' treatAs='absFileRegKey'/>" +
				"<ProcessException pathName='HKLM\\SOFTWARE\\WFCUTests:Missing' treatAs='absFileRegKey'/>" +
				"<ProcessException pathName='" + Path.Combine(root, "gone.exe") + "' treatAs='absFilePath'/>" +
				"<ProcessExceptionRelPath pathName='rel.exe' treatAs='relFilePath'><DisplayName>Rel</DisplayName></ProcessExceptionRelPath>" +
				"<ProcessExceptionBasePath pathName='HKLM\\SOFTWARE\\WFCUTests:Folder' treatAs='absFolderRegKey'>" +
				"<ProcessExceptionRelPath pathName='sub.exe' treatAs='relFilePath'/></ProcessExceptionBasePath>" +
				"</ProcessExceptionList></FirewallConfig>");
			try
			{
				XmlDocument doc = WFCUHelpers.ValidateAndLocalize(file);
				XmlNamespaceManager ns = new XmlNamespaceManager(doc.NameTable);
				ns.AddNamespace("w", WFCUHelpers.WFCUNamespaceURI);
				ArrayList paths = new ArrayList();
				foreach (XmlElement e in doc.SelectNodes("//w:ProcessException", ns))
				{
					Assert.Equal("absFilePath", e.GetAttribute("treatAs"));
					paths.Add(e.GetAttribute("pathName"));
				}
				// Every resolved entry comes out as an absFilePath ProcessException in document
				// order. Joins use a backslash: %programfiles%\App\shell.exe becomes root +
				// "/Program Files\App\shell.exe". gone.exe and the Missing value are left out and
				// named in a Question element instead.
				Assert.Equal(new[] { Path.Combine(root, "abs.exe"), root + "/Program Files\\App\\shell.exe", Path.Combine(root, "abs.exe"),
					Path.Combine(root, "base") + "\\rel.exe", root + "/Windows\\sub.exe" }, paths.ToArray());
				string question = doc.SelectSingleNode("//w:ProcessExceptionList/*[local-name()='Question']", ns).InnerText;
				Assert.Contains(Path.Combine(root, "gone.exe"), question);
				Assert.Contains("HKLM\\SOFTWARE\\WFCUTests:Missing", question);

				File.WriteAllText(file, "<FirewallConfig xmlns='urn://www.solvito.net/schema/2004/WFCU'><ProcessExceptionList>" +
					"<ProcessException pathName='x' treatAs='relative'/></ProcessExceptionList></FirewallConfig>");
				// An unknown treatAs value makes validation throw instead of returning a document.
				Assert.Throws<InvalidOperationException>(() => WFCUHelpers.ValidateAndLocalize(file));
			}
			finally
			{
				// Undo the environment variable, the registry key and the folder even when an
				// assertion fails.
				Environment.SetEnvironmentVariable("SHELL32_STANDIN_ROOT", null);
				Registry.LocalMachine.DeleteSubKeyTree(@"SOFTWARE\WFCUTests");
				Directory.Delete(root, true);
			}
		}

		/// <summary>
		/// Wraps the given lists in a FirewallConfig root in the control-file namespace, so XPath
		/// with the w prefix finds their elements.
		/// </summary>
		static XmlDocument Doc(string lists)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml("<FirewallConfig xmlns='urn://www.solvito.net/schema/2004/WFCU'>" + lists + "</FirewallConfig>");
			return doc;
		}

		[Fact]
		public void MergingKeepsOneOfEachDuplicateException()
		{
			// Overlaps: /a appears twice, port 80 TCP twice beside 80 UDP, and Echo twice beside
			// Redirect. Two of each kind remain, so 80 TCP and 80 UDP count as different. Limits
			// with enableAnon in the third document sets bDCOMConfig.
			ArrayList docs = new ArrayList {
				Doc("<ProcessExceptionList><ProcessException pathName='/a' treatAs='absFilePath'/></ProcessExceptionList>" +
					"<PortExceptionList><PortException portNumber='80' portType='TCP'/></PortExceptionList>"),
				Doc("<ProcessExceptionList><ProcessException pathName='/a' treatAs='absFilePath'/><ProcessException pathName='/b' treatAs='absFilePath'/></ProcessExceptionList>" +
					"<PortExceptionList><PortException portNumber='80' portType='TCP'/><PortException portNumber='80' portType='UDP'/></PortExceptionList>" +
					"<ICMPExceptionList><ICMPException command='Echo'/></ICMPExceptionList>"),
				Doc("<ICMPExceptionList><ICMPException command='Echo'/><ICMPException command='Redirect'/></ICMPExceptionList><Limits enableAnon='true'/>") };
			FormMasterControlFile master = new FormMasterControlFile(docs);
			Assert.True(master.FormFile());
			Assert.True(master.bDCOMConfig);
			XmlNamespaceManager ns = new XmlNamespaceManager(master.MasterFile.NameTable);
			ns.AddNamespace("w", WFCUHelpers.WFCUNamespaceURI);
			Assert.Equal(2, master.MasterFile.SelectNodes("//w:ProcessException", ns).Count);
			Assert.Equal(2, master.MasterFile.SelectNodes("//w:PortException", ns).Count);
			Assert.Equal(2, master.MasterFile.SelectNodes("//w:ICMPException", ns).Count);

			// A step that fails on an earlier file fails the merge, though the last file merges.
			docs = new ArrayList {
				Doc("<ProcessExceptionList><ProcessException pathName='/a' treatAs='absFilePath'/></ProcessExceptionList>"),
				Doc("<ProcessExceptionList><ProcessException pathName=\"/opt/O'Neil/b\" treatAs='absFilePath'/></ProcessExceptionList>"),
				Doc("<ProcessExceptionList><ProcessException pathName='/c' treatAs='absFilePath'/></ProcessExceptionList>") };
			// The second document's path contains an apostrophe, and FormFile is expected to
			// return false for the whole set.
			Assert.False(new FormMasterControlFile(docs).FormFile());
		}

		[Fact]
		public void AnonymousRightsAreMergedIntoItsAces()
		{
			// Access: Anonymous already has an allow entry of 0x1 ahead of Everyone. It is raised
			// to 0x7 and keeps its place. Launch: the Anonymous deny of 0x1B is gone, and an allow
			// of 0x1B follows Everyone.
			Dcom.Set("O:BAG:BAD:(A;;0x1;;;AN)(A;;0x7;;;WD)", "O:BAG:BAD:(D;;0x1B;;;AN)(A;;0x1F;;;WD)");
			WFCUHelpers.ApplyDCOMLimits();
			Assert.Equal("A S-1-5-7 0x7, A S-1-1-0 0x7", Dcom.Get("MachineAccessRestriction"));
			Assert.Equal("A S-1-1-0 0x1F, A S-1-5-7 0x1B", Dcom.Get("MachineLaunchRestriction"));

			// With no Anonymous entry in access, one with Everyone's 0x7 is appended. The launch
			// deny of 0xFF stays first with mask 0xE5, and an allow of 0x1B is added after it.
			Dcom.Set("O:BAG:BAD:(A;;0x7;;;WD)", "O:BAG:BAD:(D;;0xFF;;;AN)");
			WFCUHelpers.ApplyDCOMLimits();
			Assert.Equal("A S-1-1-0 0x7, A S-1-5-7 0x7", Dcom.Get("MachineAccessRestriction"));
			Assert.Equal("D S-1-5-7 0xE5, A S-1-5-7 0x1B", Dcom.Get("MachineLaunchRestriction"));
		}
	}
}
