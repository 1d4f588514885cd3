/*
 * Drives the helper's packet protocol end to end. One HelperProcess fixture is started for the
 * whole class, and each test sends key/value Packets over loopback through helper.Send, then
 * checks keys in the answer. A success key marks success, and an error key names the refusal, such
 * as error_disallowed_file or error_not_found. File tests work in a folder of their own under the
 * fixture's folder. Registry keys, borrow folders and feature names get GUIDs, because the
 * helper's registry and shared data outlive any single test.
 */
using System;
using System.IO;
using System.Text;
using TorvaZa.SolviTo.FTActivationBoost;
using Xunit;

namespace FTActivationBoost.Tests
{
    /// <summary>
    /// Each packet command sent to the running helper over loopback.
    /// </summary>
    public class CommandTests : IClassFixture<HelperProcess>, IDisposable
    {
        /// <summary>
        /// Registry commands accept subkeys of this key, but deleteregkey refuses the key itself.
        /// </summary>
        private const string OwnKey = @"Software\Fenlevio Software\SolviTo Activation";
        private readonly HelperProcess helper;
        private readonly string folder;

        /// <summary>
        /// xUnit hands the same running helper to every test instance, while each instance gets its
        /// own file folder.
        /// </summary>
        public CommandTests(HelperProcess helper)
        {
            this.helper = helper;
            folder = Path.Combine(helper.Folder, "files-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
        }

        public void Dispose()
        {
            Directory.Delete(folder, true);
        }

        /// <summary>
        /// The failure message carries the helper's error and exceptionmsg values, so a refused
        /// command shows its reason.
        /// </summary>
        private static void AssertSuccess(Packet response)
        {
            Assert.NotNull(response);
            Assert.True(response["success"] != null, "no success in answer; error " + response["error"] + " " + response["exceptionmsg"]);
        }

        /// <summary>
        /// The attachment carries the raw file bytes, path must be absolute, and name is the bare
        /// file name.
        /// </summary>
        private Packet WriteFile(string name, byte[] data)
        {
            Packet request = new Packet();
            request["command"] = "writefile";
            request["path"] = folder;
            request["name"] = name;
            request.DataAttachment = data;
            return helper.Send(request);
        }

        [Fact]
        public void GetInfo_AnswersTheHelperVersion()
        {
            Assert.Matches(@"^\d+\.\d+\.\d+\.\d+$", helper.Send("command", "getinfo")["version"]);
        }

        [Fact]
        public void WriteFile_WritesLicenceFilesOnly()
        {
            // The data includes a zero byte, which shows the attachment is written byte for byte
            // rather than as text.
            AssertSuccess(WriteFile("site.lic", new byte[] { 0x41, 0, 0x42 }));
            Assert.Equal(new byte[] { 0x41, 0, 0x42 }, File.ReadAllBytes(Path.Combine(folder, "site.lic")));

            // The name's extension decides what is allowed: .exe is refused and nothing is
            // created. A relative path is refused with its own error.
            Assert.Equal("error_disallowed_file", WriteFile("tool.exe", new byte[] { 1 })["error"]);
            Assert.False(File.Exists(Path.Combine(folder, "tool.exe")));
            Assert.Equal("error_path_not_absolute", helper.Send(WithData("command", "writefile", "path", "relative", "name", "a.lic"))["error"]);
        }

        [Fact]
        public void WriteFile_AppendsToTextFilesOnly()
        {
            File.WriteAllText(Path.Combine(folder, "log.txt"), "one ");
            // The append key is present with an empty value, which turns the write into an append,
            // so the "two" attachment from WithData follows "one ".
            AssertSuccess(helper.Send(WithData("command", "writefile", "path", folder, "name", "log.txt", "append", "")));
            Assert.Equal("one two", File.ReadAllText(Path.Combine(folder, "log.txt")));
            // Appending is refused for .lic even though plain writes to .lic are allowed, so each
            // mode has its own extension list.
            Assert.Equal("error_disallowed_file", helper.Send(WithData("command", "writefile", "path", folder, "name", "site.lic", "append", ""))["error"]);
        }

        /// <summary>
        /// Builds the same key/value packet as helper.Send's params form, but always attaches the
        /// ASCII bytes of "two".
        /// </summary>
        private static Packet WithData(params string[] keysAndValues)
        {
            Packet request = new Packet();
            for (int i = 0; i < keysAndValues.Length; i += 2)
                request[keysAndValues[i]] = keysAndValues[i + 1];
            request.DataAttachment = Encoding.ASCII.GetBytes("two");
            return request;
        }

        [Fact]
        public void ReadFile_ReturnsTheFileAsAttachment()
        {
            // .opt files can be read, while .txt, which can be appended to, cannot, so the read
            // list differs from the write lists.
            File.WriteAllText(Path.Combine(folder, "options.opt"), "INCLUDE x");
            Packet response = helper.Send("command", "readfile", "path", folder, "name", "options.opt");
            Assert.Equal("INCLUDE x", Encoding.ASCII.GetString(response.DataAttachment));
            Assert.Equal("error_not_found", helper.Send("command", "readfile", "path", folder, "name", "none.lic")["error"]);
            Assert.Equal("error_disallowed_file", helper.Send("command", "readfile", "path", folder, "name", "x.txt")["error"]);
        }

        [Fact]
        public void DeleteFile_DeletesLicenceFiles()
        {
            // The ._L2 extension counts as deletable, but .txt does not, and a refused file stays
            // on disk.
            File.WriteAllText(Path.Combine(folder, "old._L2"), "x");
            AssertSuccess(helper.Send("command", "deletefile", "path", folder, "name", "old._L2"));
            Assert.False(File.Exists(Path.Combine(folder, "old._L2")));
            File.WriteAllText(Path.Combine(folder, "keep.txt"), "x");
            Assert.Equal("error_disallowed_file", helper.Send("command", "deletefile", "path", folder, "name", "keep.txt")["error"]);
            Assert.True(File.Exists(Path.Combine(folder, "keep.txt")));
        }

        [Fact]
        public void RenameFile_RenamesBetweenLicenceNames()
        {
            File.WriteAllText(Path.Combine(folder, "a.lic"), "x");
            // Both the old and the new name must be on the allowed list: .lic to ._L1 passes, ._L1
            // to .opt is refused.
            AssertSuccess(helper.Send("command", "renamefile", "path", folder, "name", "a.lic", "newname", "a._L1"));
            Assert.True(File.Exists(Path.Combine(folder, "a._L1")));
            Assert.Equal("error_disallowed_file", helper.Send("command", "renamefile", "path", folder, "name", "a._L1", "newname", "a.opt")["error"]);
        }

        [Fact]
        public void CopyFile_CopiesUnderAFreeName()
        {
            string to = Path.Combine(folder, "to");
            Directory.CreateDirectory(to);
            File.WriteAllText(Path.Combine(folder, "a.lic"), "new");
            File.WriteAllText(Path.Combine(to, "a.lic"), "other");
            // a.lic already exists in the target folder, so the helper copies under a-1.lic and
            // reports the name it chose in the answer's name key.
            Packet response = helper.Send("command", "copyfile", "frompath", folder, "topath", to, "name", "a.lic");
            Assert.Equal("a-1.lic", response["name"]);
            Assert.Equal("new", File.ReadAllText(Path.Combine(to, "a-1.lic")));
        }

        [Fact]
        public void EnumActivationFiles_ListsLicFiles()
        {
            File.WriteAllText(Path.Combine(folder, "a.lic"), "x");
            File.WriteAllText(Path.Combine(folder, "b.opt"), "x");
            // Only .lic files are listed, each as a full path under file_0, file_1 and so on, and
            // the first missing index ends the list. A folder that does not exist gives
            // error_not_found.
            Packet response = helper.Send("command", "enumactivationfiles", "path", folder);
            Assert.Equal(Path.Combine(folder, "a.lic"), response["file_0"]);
            Assert.Null(response["file_1"]);
            Assert.Equal("error_not_found", helper.Send("command", "enumactivationfiles", "path", Path.Combine(folder, "none"))["error"]);
        }

        [Fact]
        public void RegistryCommands_WriteReadDeleteUnderTheOwnKeyOnly()
        {
            string key = OwnKey + @"\Test" + Guid.NewGuid().ToString("N");
            // The kind is given as lower-case reg_dword and still accepted; readregkey returns the
            // DWORD as the decimal string "5".
            AssertSuccess(helper.Send("command", "writeregkey", "key", key, "name", "Count", "value", "5", "kind", "reg_dword"));
            Assert.Equal("5", helper.Send("command", "readregkey", "key", key, "name", "Count")["value"]);
            // deleteregkey removes the whole subkey, so the later read finds nothing and reports
            // error_not_found.
            AssertSuccess(helper.Send("command", "deleteregkey", "key", key));
            Assert.Equal("error_not_found", helper.Send("command", "readregkey", "key", key, "name", "Count")["error"]);
        }

        [Fact]
        public void RegistryCommands_RefuseKeysOutsideTheLimits()
        {
            // Keys outside the own key are refused for writing and reading, and the own key itself
            // cannot be deleted.
            Assert.Equal("error_disallowed_key", helper.Send("command", "writeregkey", "key", @"Software\FLEXlm License Manager", "name", "LM_LICENSE_FILE", "value", "x", "kind", "REG_SZ")["error"]);
            Assert.Equal("error_disallowed_key", helper.Send("command", "readregkey", "key", @"Software\Microsoft", "name", "x")["error"]);
            Assert.Equal("error_disallowed_key", helper.Send("command", "deleteregkey", "key", OwnKey)["error"]);
            // the lmgrd log value is the one value allowed outside the own key
            AssertSuccess(helper.Send("command", "writeregkey", "key", @"Software\FLEXlm License Manager\SolviTo Activation Service", "name", "lmgrd_log_file", "value", "/tmp/lmgrd.log", "kind", "REG_SZ"));
            // With nocreate present, writing under a missing key returns error_not_found instead
            // of creating the key.
            Assert.Equal("error_not_found", helper.Send("command", "writeregkey", "key", OwnKey + @"\Missing", "name", "x", "value", "1", "kind", "REG_SZ", "nocreate", "")["error"]);
        }

        [Fact]
        public void FlexService_StartStopReread()
        {
            // Each service command only has to answer with success; the reread's effect is checked
            // through the helper's output below.
            AssertSuccess(helper.Send("command", "startflexservice"));
            AssertSuccess(helper.Send("command", "stopflexservice"));
            AssertSuccess(helper.Send("command", "rereadflexservice"));
            // the helper's output comes through its terminal after the answer; wait for the line
            HelperProcess.WaitFor(() => helper.Output.Contains("FlexControl.RationedReread") ? 1 : 0, 15);
        }

        [Fact]
        public void SetFileAssociations_RegistersLicFiles()
        {
            // The helper writes the association into its Mono registry folder, and the test reads
            // the resulting values.xml file directly.
            AssertSuccess(helper.Send("command", "setfileassociations", "iconresource", "icon.ico"));
            string command = Path.Combine(helper.RegistryFolder, "ClassesRoot", "licfile", "shell", "open", "command", "values.xml");
            // The file may appear only after the answer arrives, so it is polled for up to 15
            // seconds.
            HelperProcess.WaitFor(() => File.Exists(command) ? 1 : 0, 15);
            Assert.Contains("NOTEPAD.EXE %1", File.ReadAllText(command));
        }

        [Fact]
        public void FlexBorrowAndReturn_AreRefused()
        {
            // With every argument given, the borrow reaches the licensing library and fails there:
            // error_flex with a non-zero status. A request with no version is refused as
            // error_version_unspecified.
            Packet borrow = helper.Send("command", "flexborrow", "feature", "fta.system", "version", "1.0", "username", "user",
                                        "datestring", "31-dec-2030", "days", "1", "hours", "0", "flexpath", folder);
            Assert.Equal("error_flex", borrow["error"]);
            Assert.NotEqual("0", borrow["status"]);
            Packet giveBack = helper.Send("command", "flexreturn", "feature", "fta.system", "flexpath", folder, "username", "user");
            Assert.Equal("error_flex", giveBack["error"]);
            Assert.Equal("error_version_unspecified", helper.Send("command", "flexborrow", "feature", "f")["error"]);
        }

        [Fact]
        public void BorrowQueues_PropagateEnumerateCleanup()
        {
            // A random SID and feature keep this test's files apart in the machine-wide Borrow
            // folder; the finally block removes both.
            string sid = "S-1-5-21-" + Guid.NewGuid().ToString("N");
            string borrow = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "TorvaZa", "Borrow");
            string user = Path.Combine(borrow, sid);
            string feature = "f" + Guid.NewGuid().ToString("N");
            try
            {
                // The user's folder holds an open borrow file, and its Closed subfolder holds a
                // copy with different text, so the tests can tell which one was copied.
                Directory.CreateDirectory(Path.Combine(user, "Closed"));
                File.WriteAllText(Path.Combine(user, feature + ".lic"), "BORROW");
                File.WriteAllText(Path.Combine(user, "Closed", feature + ".lic"), "CLOSED");

                // Propagating copies the user's open borrow file, not the Closed one, into Shared
                // under the same name.
                AssertSuccess(helper.Send("command", "propagatesharedborrow", "sid", sid, "feature", feature));
                Assert.Equal("BORROW", File.ReadAllText(Path.Combine(borrow, "Shared", feature + ".lic")));

                // Entries come back as feature_i and context_i pairs up to the first missing
                // index. The feature must appear once in the user context and once in the shared
                // context.
                Packet list = helper.Send("command", "enumflexborrows", "sid", sid);
                string contexts = "";
                for (int i = 0; list["feature_" + i] != null; i++)
                    if (list["feature_" + i] == feature)
                        contexts += list["context_" + i] + ";";
                Assert.Contains("user;", contexts);
                Assert.Contains("shared;", contexts);

                // Cleanup after a return removes the Closed copy.
                AssertSuccess(helper.Send("command", "returncleanup", "sid", sid, "feature", feature));
                Assert.False(File.Exists(Path.Combine(user, "Closed", feature + ".lic")));

                // A feature with no borrow file gives error_unknown.
                Assert.Equal("error_unknown", helper.Send("command", "propagatesharedborrow", "sid", sid, "feature", "none")["error"]);
            }
            finally
            {
                Directory.Delete(user, true);
                File.Delete(Path.Combine(borrow, "Shared", feature + ".lic"));
            }
        }

        [Fact]
        public void SearchPath_WriteThenRead()
        {
            // baseversion guards against lost updates: a write must carry the version last read,
            // and each successful write changes it.
            string baseVersion = helper.Send("command", "readsearchpath")["baseversion"];
            Packet write = new Packet();
            write["command"] = "writesearchpath";
            write["baseversion"] = baseVersion;
            // Entries are numbered through type_i, text_i, alias_i and selected_i. The server
            // entry is given as port@host and has no alias.
            write["type_0"] = "local"; write["text_0"] = folder; write["alias_0"] = "Here"; write["selected_0"] = "yes";
            write["type_1"] = "server"; write["text_1"] = "27000@licsrv"; write["selected_1"] = "no";
            AssertSuccess(helper.Send(write));

            Packet read = helper.Send("command", "readsearchpath");
            Assert.Equal(folder, read["text_0"]);
            Assert.Equal("Here", read["alias_0"]);
            Assert.Equal("server", read["type_1"]);
            Assert.Equal("no", read["selected_1"]);
            Assert.NotEqual(baseVersion, read["baseversion"]);

            // a path read before the last write can no longer be written
            Assert.Equal("error_sync", helper.Send(write)["error"]);
        }

        [Fact]
        public void MalformedPackets_GetNoAnswerAndTheHelperGoesOn()
        {
            // In the wire form, the first 4 bytes give the length of what follows, which is also
            // how SendBytes knows an answer is complete. Setting that length to 2 breaks the
            // frame.
            byte[] good = helper.Send("command", "getinfo").GetBytes();
            byte[] wrongLength = (byte[])good.Clone();
            BitConverter.GetBytes(2).CopyTo(wrongLength, 0);
            Assert.Empty(helper.SendBytes(wrongLength));

            byte[] keyTooLong = (byte[])good.Clone();
            // Bytes 4 to 7 hold the first key's length; 1000 runs past the packet's end. The
            // helper closes such connections without an answer, so SendBytes returns an empty
            // array.
            BitConverter.GetBytes(1000).CopyTo(keyTooLong, 4);
            Assert.Empty(helper.SendBytes(keyTooLong));

            // A well-formed packet with an unknown command still gets an error answer, and the
            // final getinfo shows the helper kept serving after the malformed ones.
            Assert.Equal("error_unknown_command", helper.Send("command", "format")["error"]);
            Assert.NotNull(helper.Send("command", "getinfo")["version"]);
        }
    }
}
