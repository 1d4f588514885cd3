/*
 * Unit tests of the core rules, run inside this process: command line parsing and execution order,
 * registry elements saved encrypted and read back, expression syntax and values, context menus
 * built from registry nodes, service start order, logging, report dialogs and the edition values.
 * Commands is a subclass that reaches the protected parser and command list. Tests that open a
 * modal form arm Shell.OnDialog first, so a timer can answer the form. The static lists in
 * Recorder and Svc are cleared before each run, and files go into GUID-named folders under
 * Shell.Data.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Commands;
using ELDENIA.ADK.UI.Logging;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Registration.Elements;
using Xunit;

namespace ELDENIA.ADK.UI.Tests
{
	/// <summary>
	/// The rules the jobs rest on: command line parsing and priorities, registry
	/// elements, encryption and checksum, expressions, service start order,
	/// logging, reports and the edition gate.
	/// </summary>
	public class RulesTests
	{
		private class Commands : ApplicationCommands
		{
			public Commands()
			{
				// The base singleton is initialised in the constructor, before any Parse or Run.
				InitializeSingleton();
			}

			public Command Parse(params string[] args)
			{
				// Parsing starts at index 0 of args. An unknown switch yields null, as the test
				// below shows.
				return GetCommandFromCmdLineArgs(args, 0);
			}

			public void Run(params Command[] cmds)
			{
				// Replaces the command list with exactly the given commands, then runs those that
				// are not service commands.
				m_commands = new CommandCollection();
				m_commands.AddRange(cmds);
				ExecuteNonServiceCommands();
			}
		}

		private class Recorder : CommandAction
		{
			/// <summary>
			/// Every Recorder appends to this one static list, which is never reset by itself.
			/// </summary>
			public static List<string> Order = new List<string>();
			private string m_name;
			private CommandPriority m_priority;
			/// <summary>
			/// The base gets an empty argument array. Name and priority come only from the
			/// constructor.
			/// </summary>
			public Recorder(string name, CommandPriority priority) : base(new string[0]) { m_name = name; m_priority = priority; }
			public override string CommandName { get { return m_name; } }
			public override string CommandDescription { get { return m_name; } }
			public override CommandPriority Priority { get { return m_priority; } }
			public override void Execute() { Order.Add(m_name); }
		}

		[Fact]
		public void CommandLineParsingAndPriorities()
		{
			Commands commands = new Commands();

			// "LOG" matches the "log" parameter, so parameter names ignore case. Both words after
			// the switch become its arguments.
			RegisterCommand register = Assert.IsType<RegisterCommand>(commands.Parse("/register", "xml", "LOG"));
			Assert.Equal(2, register.Arguments.Length);
			Assert.True(register.Params.GetParameterByName("xml").IsSpecified);
			Assert.True(register.Params.GetParameterByName("log").IsSpecified);
			Assert.False(register.Params.GetParameterByName("erc").IsSpecified);

			// Arguments stop at the next switch; a path is the regfile's positional parameter.
			Command regfile = commands.Parse("/RegFile", "my.erc", "/debug");
			// "/RegFile" matches in any case, and "/debug" starts a new switch instead of being an
			// argument.
			Assert.IsType<RegFileOption>(regfile);
			Assert.Equal("my.erc", regfile.Params[0].ParameterValue);

			// An unknown switch gives no command (the caller then shows the usage).
			Assert.Null(commands.Parse("/nosuchswitch"));

			// Higher priorities run first; within one priority the last parsed runs first.
			Recorder.Order.Clear();
			commands.Run(new Recorder("low", CommandPriority.Low), new Recorder("high1", CommandPriority.High),
				new Recorder("normal", CommandPriority.Normal), new Recorder("high2", CommandPriority.High));
			// The commands go in as low, high1, normal, high2. Both High commands run first, in
			// reverse parse order, then Normal, then Low.
			Assert.Equal(new[] { "high2", "high1", "normal", "low" }, Recorder.Order.ToArray());
		}

		[Fact]
		public void UsageShowsTheSwitchesAndStops()
		{
			bool shown = false;
			// The timer is armed before Execute because the usage dialog is modal and would
			// otherwise block the test.
			Shell.OnDialog(f => { shown = true; f.Close(); });
			// Execute shows the usage and then throws StopManagerExecutionException. Its argument
			// here is null.
			Assert.Throws<StopManagerExecutionException>(() => new InfoCommand(null).Execute());
			Assert.True(shown);

			List<string> listed = new List<string>();
			// Only public commands that are not ApplicationOption are collected. Sorted, they give
			// the eight names below.
			foreach (Command cmd in ApplicationCommands.Instance.GetAllPossibleCommands())
				if (cmd.IsPublicCommand && !(cmd is ApplicationOption))
					listed.Add(cmd.CommandName);
			listed.Sort();
			Assert.Equal(new[] { "?", "debug", "nosplash", "regfile", "register", "silent", "test", "unregister" }, listed.ToArray());
		}

		[Fact]
		public void RegistryElementsWriteAndReadBackEncryptedWithChecksum()
		{
			// A GUID-named folder keeps each run's registry file apart.
			string dir = Path.Combine(Shell.Data, "reg-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(dir);
			string file = Path.Combine(dir, "Registry.erc");

			// The registry is built in memory (null path) and written encrypted by Save.
			XDocRegistry registry = new XDocRegistry(null, RegistryFormat.Encrypted);
			new PackageElement(registry, "Pkg", "P", "Packages\\Pkg", new VersionNumber("1.2.3.4"));
			new ServiceProviderElement(registry, "Pkg", "SvcA", "Auto", "a.dll", "N.SvcA", new[] { "SvcB" }, "2", null);
			// A lower revision does not overwrite; an equal or higher one does.
			new ServiceProviderElement(registry, "Pkg", "SvcA", "OnDemand", "a.dll", "N.SvcA", null, "1", null);
			new ManagerDriverElement(registry, "Pkg", "3", "N.Driver", "d.dll", null);
			registry.Save(file);

			// The saved file holds no plain "registry" text, so none of the XML appears as
			// written.
			Assert.DoesNotContain("registry", File.ReadAllText(file));
			using (XPathRegistry read = new XPathRegistry(file, RegistryFormat.Encrypted))
			{
				Assert.Equal("Packages\\Pkg", read.SelectSingleNode("//package[@id='Pkg']").Attributes["defaultPath"]);
				CRegistryNode svc = read.SelectSingleNode("//package[@id='Pkg']/serviceProviders/serviceProvider[@id='SvcA']");
				// This is still "Auto": the second SvcA, with revision "1", did not replace the
				// one with "2".
				Assert.Equal("Auto", svc.Attributes["startup"]);
				// The wrapper reads its ID and dependencies back from the node, for package Pkg.
				ServiceWrapper wrapper = ServiceWrapper.FromRegistryNode(svc, "Pkg");
				Assert.Equal(new[] { "SvcB" }, wrapper.Dependencies);
				Assert.Equal("SvcA", wrapper.ID);
				Assert.Equal("N.Driver", read.SelectSingleNode("//managerDrivers/managerDriver[@driverIndex='3']").Attributes["class"]);
			}

			// The checksum follows the content: a changed registry saves another one.
			XDocRegistry edit = new XDocRegistry(file, RegistryFormat.Encrypted);
			// Opening the saved file for editing brings back the root's "cs" checksum attribute.
			string cs = edit.SelectSingleNode("/registry").Attributes["cs"];
			Assert.NotNull(cs);
			new CommandElement("mycmd", "c.dll", "N.Cmd", edit);
			edit.Save(file);
			using (XPathRegistry read = new XPathRegistry(file, RegistryFormat.Encrypted))
			{
				// Adding the command changed the content, so saving wrote a different checksum.
				Assert.NotEqual(cs, read.SelectSingleNode("/registry").Attributes["cs"]);
				Assert.Equal("N.Cmd", read.SelectSingleNode("//command[@id='mycmd']").Attributes["class"]);
			}
		}

		[Fact]
		public void ExpressionSyntaxAndValues()
		{
			string error;
			// STATE, SERVICE and COMMAND keywords, "!", AND, OR and parentheses are accepted.
			// error holds the failure text and serves as the assertion message.
			Assert.True(ExpressionChecker.CheckSyntax("STATE.A OR !SERVICE.S.Started AND (COMMAND.debug.Specified)", out error), error);
			// A trailing operator, an unknown keyword and an unclosed parenthesis all fail the
			// check.
			Assert.False(ExpressionChecker.CheckSyntax("STATE.A AND", out error));
			Assert.False(ExpressionChecker.CheckSyntax("WHATEVER.A", out error));
			Assert.Contains("Invalid keyword", error);
			Assert.False(ExpressionChecker.CheckSyntax("(STATE.A", out error));

			ExpressionChecker checker = new ExpressionChecker();
			// FALSE evaluates false. With these flags "!STATE.A" is also false, and an empty
			// expression is true.
			Assert.False(checker.EvaluateExpression("FALSE", true, true));
			Assert.False(checker.EvaluateExpression("!STATE.A", true, true));
			Assert.True(checker.EvaluateExpression("", true, true));
		}

		[Fact]
		public void ContextMenuOfADataClassIsBuiltFromItsRegistryNodeByOrder()
		{
			// The attributes as a package puts them on its service methods (not here, where /register scans).
			XDocRegistry registry = new XDocRegistry(null, RegistryFormat.Encrypted);
			// The test method itself is the member the attributes are registered against.
			System.Reflection.MethodInfo method = typeof(RulesTests).GetMethod("ContextMenuOfADataClassIsBuiltFromItsRegistryNodeByOrder");
			// The orders are 300, 100, 200 and 50. "FALSE" in one condition slot disables Open,
			// and "FALSE" in another hides Hidden. The "TRUE" separator stays. Open also names the
			// data class N.Other.
			foreach (IRegisterable attribute in new IRegisterable[] {
				new ContextMenuItemServiceProviderMethodAttribute("Props", "&Properties", 300, null, null, Shortcut.None, "N.Data"),
				new ContextMenuItemServiceProviderMethodAttribute("Hidden", "Hidden", 100, null, null, Shortcut.None, null, "FALSE", null, "N.Data"),
				new ContextMenuItemSeparatorConditionalAttribute(200, "TRUE", "N.Data"),
				new ContextMenuItemServiceProviderMethodAttribute("Open", "&Open", 50, null, null, Shortcut.None, "FALSE", null, null, "N.Data", "N.Other") })
				attribute.Register(registry, "Pkg", "1", AttributeTargets.Method, method);

			ContextMenuStrip menu = ELDENIA.ADK.UI.Services.MenuServiceProvider.ContextMenuFromRegistryNode(
				registry.SelectSingleNode("//package[@id='Pkg']/contextMenus/contextMenu[@dataClass='N.Data']"));
			List<string> items = new List<string>();
			foreach (ToolStripItem item in menu.Items)
				items.Add((item is ToolStripSeparator ? "-" : item.Text) + (item.Available ? "" : " hidden") + (item.Enabled ? "" : " disabled"));
			// Items come out in ascending order value: Open 50, Hidden 100, separator 200,
			// Properties 300.
			Assert.Equal(new[] { "&Open disabled", "Hidden hidden", "-", "&Properties" }, items.ToArray());
			// A null node gives no menu.
			Assert.Null(ELDENIA.ADK.UI.Services.MenuServiceProvider.ContextMenuFromRegistryNode(null));
		}

		private class Svc : IDisposable
		{
			/// <summary>
			/// Each subclass constructor appends its name here, so the order of creation is the
			/// start order.
			/// </summary>
			public static List<string> Started = new List<string>();
			public Svc() { }
			public void Dispose() { }
		}
		private class SvcA : Svc { public SvcA() { Started.Add("SvcA"); } }
		private class SvcB : Svc { public SvcB() { Started.Add("SvcB"); } }
		private class SvcC : Svc { public SvcC() { Started.Add("SvcC"); } }

		[Fact]
		public void ServicesStartAfterTheirDependencies()
		{
			ServiceWrapperDictionary wrappers = new ServiceWrapperDictionary();
			wrappers.Add(new ServiceWrapper("t", typeof(SvcA), ServiceStartup.Auto, new[] { "SvcB" }, "P", false));
			wrappers.Add(new ServiceWrapper("t", typeof(SvcB), ServiceStartup.Auto, new[] { "SvcC" }, "P", false));
			wrappers.Add(new ServiceWrapper("t", typeof(SvcC), ServiceStartup.Auto, null, "P", false));
			StartQueue queue = new StartQueue(wrappers);
			// The services are queued as A, C, B, yet each starts after its dependency: C needs
			// none, B needs C, and A needs B.
			queue.AddToQueue(wrappers["SvcA"]);
			queue.AddToQueue(wrappers["SvcC"]);
			queue.AddToQueue(wrappers["SvcB"]);
			Svc.Started.Clear();
			queue.StartServices();
			Assert.Equal(new[] { "SvcC", "SvcB", "SvcA" }, Svc.Started.ToArray());

			// A dependency cycle is refused.
			ServiceWrapperDictionary cycle = new ServiceWrapperDictionary();
			cycle.Add(new ServiceWrapper("t", typeof(SvcA), ServiceStartup.Auto, new[] { "SvcB" }, "P", false));
			cycle.Add(new ServiceWrapper("t", typeof(SvcB), ServiceStartup.Auto, new[] { "SvcA" }, "P", false));
			StartQueue cyclic = new StartQueue(cycle);
			cyclic.AddToQueue(cycle["SvcA"]);
			// A and B depend on each other, so starting A throws ApplicationException.
			Assert.Throws<ApplicationException>(() => cyclic.StartServices());
		}

		[Fact]
		public void LogsShowInTheControlAndGoToFiles()
		{
			string dir = Path.Combine(Shell.Data, "log-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(dir);

			LogManager manager = new LogManager();
			using (TextLogControl control = new TextLogControl(manager))
			{
				// A string containing "\r\n" becomes one item of two rows, so two items are added
				// in all.
				manager.AddItem("first\r\nsecond");
				manager.AddItem(new TextLogItem("third"));
				Assert.Equal(2, manager.Items.Count);
				Assert.Equal(2, manager.Items[0].RowCount);
				Assert.Contains("first", control.Text);
				Assert.Contains("third", control.Text);
			}
			Assert.True(manager.SaveToFile(Path.Combine(dir, "saved.log")));
			// The continuation row "second" is saved with a leading tab.
			Assert.Contains("\tsecond", File.ReadAllText(Path.Combine(dir, "saved.log")));

			FileLogManager file = new FileLogManager(Path.Combine(dir, "file.log"));
			file.AddItem(new RegistrationLogItem("Pkg", "a.dll", "failed", "details"));
			// The item's four values are written tab-separated, in constructor order.
			Assert.Contains("Pkg\ta.dll\tfailed\tdetails", File.ReadAllText(Path.Combine(dir, "file.log")));
		}

		[Fact]
		public void ReportDialogAndInfoDialogReturnTheUsersChoice()
		{
			// The handler sets DialogResult, which closes the modal form, and ReportError returns
			// that result.
			Shell.OnDialog(f => { Assert.IsType<ReportForm>(f); f.DialogResult = DialogResult.Abort; });
			Assert.Equal(DialogResult.Abort, CReports.ReportError(new InvalidOperationException("boom"), ReportButtons.rbQuitDetailsContinue));

			string shown = null;
			Shell.OnDialog(f => { shown = f.GetType().Name; f.DialogResult = DialogResult.OK; });
			// Only the type of the form shown is checked, through its name.
			CReports.ReportInfoEx("Information for the user.", InfoFormButtons.bOK, ReportIcon.Exclamation);
			Assert.Equal("InfoForm", shown);
		}

		[Fact]
		public void TheLicenceClientRefusesSoTheEditionIsUnlicensed()
		{
			// JobExists is false even for an arbitrary name. The edition reads Level -1, Nied
			// true, Sedu false and an empty FeatureSet.
			Assert.False(RSIFTA.Inst.JobExists("any"));
			Assert.Equal(-1, Edgtr.Inst.Level);
			Assert.True(Edgtr.Inst.Nied);
			Assert.False(Edgtr.Inst.Sedu);
			Assert.Empty(Edgtr.Inst.FeatureSet);
		}
	}
}
