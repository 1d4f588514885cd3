using System.IO;
using System.Xml;
using Xunit;

namespace ELDENIA.ADK.UI.Tests
{
	/// <summary>
	/// The program's command line switches, run as processes.
	/// </summary>
	public class CommandLineJobsTests
	{
		[Fact]
		public void RegisterWritesRegistryBackupAndLogThenDecryptAndUnregister()
		{
			string app = Shell.Install();
			string data = Path.Combine(app, "data");

			// /register xml log: plain registry from the assemblies' attributes, and the log.
			Assert.Equal(0, Shell.Run(app, data, "/register", "xml", "log", "/silent"));
			XmlDocument xml = new XmlDocument();
			xml.Load(Path.Combine(data, "Registry.xml"));
			Assert.NotNull(xml.SelectSingleNode("/registry[@cs]/applicationPackages/package[@id='Application']/managerDrivers/managerDriver[@class='ELDENIA.ADK.UI.ShellManagerDriver']"));
			Assert.NotNull(xml.SelectSingleNode("//package[@id='Application']/serviceProviders/serviceProvider[@id='MenuServiceProvider'][dependency='CRegistryServiceProvider']"));
			Assert.NotNull(xml.SelectSingleNode("//package[@id='Application']/mainMenu/menuItem[@id='Tools']/menuItem[@id='Services'][@actionMember='OnServicesOverview']"));
			Assert.Contains("Registration was finished", File.ReadAllText(Path.Combine(data, "registration.log")));

			// /register (erc) twice: encrypted registry, the first one kept as .old.
			Assert.Equal(0, Shell.Run(app, data, "/register", "/silent"));
			Assert.False(File.Exists(Path.Combine(data, "Registry.old")));
			Assert.Equal(0, Shell.Run(app, data, "/register", "erc", "/silent"));
			Assert.True(File.Exists(Path.Combine(data, "Registry.old")));
			Assert.DoesNotContain("<registry", File.ReadAllText(Path.Combine(data, "Registry.erc")));

			// /decrypt: the encrypted registry as XML beside it.
			Assert.Equal(0, Shell.Run(app, data, "/decrypt"));
			xml.Load(Path.Combine(data, "Decrypted.Registry.xml"));
			Assert.NotNull(xml.SelectSingleNode("//package[@id='Application']/managerDrivers/managerDriver"));

			// /unregister: the common application data folder is removed.
			Assert.Equal(0, Shell.Run(app, data, "/unregister", "/silent"));
			Assert.False(Directory.Exists(data));
		}

		[Fact]
		public void SilentRegistrationWithErrorsIsAbortedWithExitCode1()
		{
			string app = Shell.Install();
			string data = Path.Combine(app, "data");
			// A second copy of the Application package's assembly is a registration error.
			Directory.CreateDirectory(Path.Combine(app, "sub"));
			File.Copy(Path.Combine(app, "Core.dll"), Path.Combine(app, "sub", "Core.dll"));
			Assert.Equal(1, Shell.Run(app, data, "/register", "xml", "log", "/silent"));
			Assert.False(File.Exists(Path.Combine(data, "Registry.xml")));
			Assert.Contains("duplicate", File.ReadAllText(Path.Combine(data, "registration.log")));
		}

		[Fact]
		public void RegfileNamesTheRegistryWritten()
		{
			string app = Shell.Install();
			string data = Path.Combine(app, "data");
			Assert.Equal(0, Shell.Run(app, data, "/regfile", "mine.xml", "/register", "xml", "/silent"));
			Assert.True(File.Exists(Path.Combine(app, "mine.xml")));
			Assert.False(File.Exists(Path.Combine(data, "Registry.xml")));
		}
	}
}
