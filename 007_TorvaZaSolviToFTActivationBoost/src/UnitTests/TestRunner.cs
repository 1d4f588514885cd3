/*
 * Checks that Runner.Run throws Win32Exception when told to start a command that cannot be found;
 * each test gets a fresh Runner and an empty output string.
 */
using System.ComponentModel;

using NUnit.Framework;
using NUnit.Mocks;

namespace TorvaZa.SolviTo.FTActivationBoost.UnitTests
{
    [TestFixture]
    public class TestRunner
    {
        private Runner runner;
        private string output;

        [SetUp]
        public void PerTestSetup()
        {
            runner = new Runner();
            output = string.Empty;
        }

        [Test]
        [ExpectedException( typeof( Win32Exception ) )] // Expect OS to throw -- couldn't find the command.
        public void Test_MissingCommand()
        {
            runner.Run( "some-dumb-invalid-command.exe", 10, out output );
        }
    }
}
