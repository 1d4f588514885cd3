/*
 * Exercises the licence library directly, with no helper process running. Each test writes licence
 * text into its own temporary folder, runs the parser or an info class over it, and checks the
 * parsed fields, the edits made to files, or the derived codes. The parser keeps state between
 * calls. SetPaths chooses the folders or files, a Parse call fills a LicensePile and remembers
 * where the matched lines were, and DeleteLines then acts on those remembered lines, so the tests
 * call them in that order. The checksums and the rehost code are recomputed here from MD5 and
 * compared with what the library produces.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using TorvaZa.SolviTo.FTACore;
using TorvaZa.SolviTo.FTALicParser;
using TorvaZa.SolviTo.FTAParseHelper;
using Xunit;

namespace FTAManager.Tests
{
    /// <summary>
    /// The rules the jobs rest on: the licence-file parser, the manual-activation checksums and
    /// licence text, the rehost code and the host-ID transport file.
    /// </summary>
    public class RuleTests : IDisposable
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so every test gets a fresh GUID-named folder
        /// and sees no other test's licence files.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "ftamanager-rules-" + Guid.NewGuid().ToString("N"));

        public RuleTests()
        {
            Directory.CreateDirectory(folder);
        }

        /// <summary>
        /// Runs after each test and removes the folder recursively, along with any files the test
        /// created or truncated.
        /// </summary>
        public void Dispose()
        {
            Directory.Delete(folder, true);
        }

        /// <summary>
        /// Returns the full path so tests can later read, rewrite or check for the file they
        /// created.
        /// </summary>
        private string Write(string name, string text)
        {
            string path = Path.Combine(folder, name);
            File.WriteAllText(path, text);
            return path;
        }

        private const string Served =
            "# served\r\n" +
            "SERVER licsrv 001122334455 27000\r\n" +
            "VENDOR flexsvr\r\n" +
            "USE_SERVER\r\n" +
            "\r\n" +
            "INCREMENT sim.pro flexsvr 14.0 1-jan-2030 5 \\\r\n" +
            "\tVENDOR_STRING=SRV0000001 BORROW=72 TS_OK vendor_info=\"PRODUCT_NAME:Sim Pro\" \\\r\n" +
            "\tSN=LS-1 START=1-jan-2020 SIGN=\"AAAA BBBB\"\r\n" +
            "FEATURE sim.std flexsvr 13.0 permanent 2 SIGN=\"CCCC\"\r\n" +
            "GARBAGE line\r\n";

        [Fact]
        public void ParserReadsLineKindsAndFieldsAndTakesTheServersHostID()
        {
            // SetPaths is given the folder, not the file, so the parser finds served.lic by
            // scanning that folder.
            Write("served.lic", Served);
            LicenseParser parser = new LicenseParser();
            parser.SetPaths(new[] { folder });
            LicensePile pile = new LicensePile();
            Assert.True(parser.ParseUpgraded(pile));

            // Only the INCREMENT and FEATURE lines become items. SERVER, VENDOR and USE_SERVER
            // instead supply HostID, Server1, Port1 and VendorDaemon to those items, and GARBAGE
            // goes to the error list.
            Assert.Equal(2, pile.Count);
            LicenseItem pro = pile[0];
            Assert.Equal(LicenseItem.ParsedLineType.Flexnet, pro.LineType);
            Assert.Equal("sim.pro", pro.Feature);
            Assert.Equal("SRV0000001", pro.Serial);
            Assert.Equal("14.0", pro.Version);
            Assert.Equal("1-jan-2030", pro.ExpiryDate);
            Assert.Equal(5, pro.Quantity);
            // PRODUCT_NAME inside vendor_info gives ProductName, BORROW=72 sets IsBorrowOk and
            // BorrowHours, and the bare TS_OK flag sets IsTerminalServerOk.
            Assert.Equal("Sim Pro", pro.ProductName);
            Assert.True(pro.IsBorrowOk);
            Assert.Equal(72, pro.BorrowHours);
            Assert.True(pro.IsTerminalServerOk);
            // The INCREMENT has no HOSTID of its own, so its host ID comes from the SERVER line.
            Assert.Equal("001122334455", pro.HostID);
            Assert.Equal("licsrv", pro.Server1);
            Assert.Equal("27000", pro.Port1);
            Assert.Equal("flexsvr", pro.VendorDaemon);
            // The FEATURE line carries no VENDOR_STRING, so it is typed VAL__FORMAT_NO_SERIAL
            // rather than Flexnet.
            Assert.Equal(LicenseItem.ParsedLineType.VAL__FORMAT_NO_SERIAL, pile[1].LineType);

            List<LicenseParseError> errors = new List<LicenseParseError>();
            // ParseUpgraded still returned true despite the unreadable line; such lines are only
            // reported through this list.
            Assert.True(parser.GetParseExceptionList(errors));
            LicenseParseError error = Assert.Single(errors);
            Assert.Equal(10, error.LineNum);
            Assert.Equal("GARBAGE line", error.Line);
        }

        [Fact]
        public void ParserFoldsAnUpgradeIntoTheLicenceItUpgrades()
        {
            // Both lines share feature, vendor string and host. The UPGRADE is folded into the
            // INCREMENT, leaving one item that keeps 13.0 as Version and 14.0 as UpgradedVersion.
            Write("up.lic",
                "INCREMENT sim.pro flexsvr 13.0 permanent uncounted VENDOR_STRING=UPG0000001 HOSTID=ABC SIGN=\"1\"\r\n" +
                "UPGRADE sim.pro flexsvr 13.0 14.0 permanent uncounted VENDOR_STRING=UPG0000001 HOSTID=ABC SIGN=\"2\"\r\n");
            LicenseParser parser = new LicenseParser();
            parser.SetPaths(new[] { folder });
            LicensePile pile = new LicensePile();
            parser.ParseUpgraded(pile);
            LicenseItem item = Assert.Single(pile);
            Assert.Equal("13.0", item.Version);
            Assert.Equal("14.0", item.UpgradedVersion);
        }

        [Fact]
        public void DeletingASerialsLinesKeepsTheOthersAndDeadFilesGo()
        {
            // One entry here spans two physical lines and matches serial and host 0A1B, which is
            // upper case against the searched 0a1b. The second entry has the same serial but host
            // FFFF, so it must survive the deletion.
            string mixed = Write("mixed.lic",
                "# keep me\r\nINCREMENT a.b flexsvr 1.0 permanent uncounted \\\r\n\tVENDOR_STRING=DEL0000001 HOSTID=0A1B SIGN=\"1\"\r\n" +
                "INCREMENT a.c flexsvr 1.0 permanent uncounted VENDOR_STRING=DEL0000001 HOSTID=FFFF SIGN=\"2\"\r\n");
            // After its matching line goes, this file holds only a VENDOR line, and
            // DeleteDeadFiles is expected to remove it.
            string alone = Write("alone.lic",
                "VENDOR flexsvr\r\nINCREMENT a.b flexsvr 1.0 permanent uncounted VENDOR_STRING=DEL0000001 HOSTID=0a1b SIGN=\"3\"\r\n");
            // This file holds no INCREMENT at all, yet it must still exist after DeleteDeadFiles.
            string pointer = Write("pointer.lic", "SERVER licsrv ANY\r\nUSE_SERVER\r\n");

            LicenseParser parser = new LicenseParser();
            string[] paths = { folder };
            parser.SetPaths(paths);
            LicensePile pile = new LicensePile();
            // Host IDs match regardless of case: 0A1B and 0a1b are both found and FFFF is not,
            // which gives two items.
            Assert.True(parser.ParseForSerialAndHostID(pile, "DEL0000001", "0a1b"));
            Assert.Equal(2, pile.Count);
            // A null result means success. Both physical lines of the continued entry are removed,
            // while the comment and the FFFF entry stay.
            Assert.Null(parser.DeleteLines());
            parser.DeleteDeadFiles(paths);

            Assert.Equal("# keep me\r\nINCREMENT a.c flexsvr 1.0 permanent uncounted VENDOR_STRING=DEL0000001 HOSTID=FFFF SIGN=\"2\"\r\n",
                File.ReadAllText(mixed));
            Assert.False(File.Exists(alone));
            Assert.True(File.Exists(pointer));

            // The parse still returns true, but nothing matches any more, so DeleteLines reports
            // NoItemsError instead of null.
            Assert.True(parser.ParseForSerialAndHostID(pile, "DEL0000001", "0a1b"));
            Assert.Equal(MANGLERERROR.NoItemsError, parser.DeleteLines().Error);
        }

        [Fact]
        public void DeletingFromAFileThatShrankSincetheParseIsRefused()
        {
            // The matching entry is the third line; the parse records its position there.
            string file = Write("short.lic", "# one\r\n# two\r\nINCREMENT a.b flexsvr 1.0 permanent uncounted VENDOR_STRING=SHR0000001 HOSTID=AB SIGN=\"1\"\r\n");
            LicenseParser parser = new LicenseParser();
            parser.SetPaths(new[] { file });
            LicensePile pile = new LicensePile();
            parser.ParseForSerialAndHostID(pile, "SHR0000001", "AB");
            // The file is cut to a single line after the parse, so the recorded position now lies
            // past its end.
            File.WriteAllText(file, "# one\r\n");
            // DeleteLines goes by the recorded line positions. Hitting end of file before that
            // line gives PrematureEOFError naming the file, rather than an edit to the wrong line.
            LicenseManglerError error = parser.DeleteLines();
            Assert.Equal(MANGLERERROR.PrematureEOFError, error.Error);
            Assert.Equal(file, error.Filename);
        }

        /// <summary>
        /// Each hash byte is XORed into sum, which is then shifted. Once sum turns negative, bit
        /// stays 1, so every later shift is by 2 instead of 1. The low 16 bits are returned as four
        /// upper-case hex digits. Encoding.Default makes the bytes depend on the platform's default
        /// encoding for non-ASCII text.
        /// </summary>
        private static string Fold(string text)
        {
            // the published rule: MD5 of the text, folded by XOR and rotation into 16 bits
            byte[] hash = MD5.Create().ComputeHash(Encoding.Default.GetBytes(text));
            int bit = 0;
            int sum = 426116119;
            foreach (byte b in hash)
            {
                sum ^= b;
                if (sum < 0) bit = 1;
                sum <<= 1 + bit;
            }
            return string.Format("{0:X4}", sum & 0xFFFF);
        }

        [Fact]
        public void ManualActivationChecksumsAndLicenceText()
        {
            // In the expected checksum text, serial, host ID, product name, server name and
            // signature appear in upper case, while the activation name keeps its case. The fields
            // are joined with ^, and unset fields leave empty slots.
            ManualActivationInfo info = new TorvaZa.SolviTo.FLEXAdapter.FLEXManualActivationInfo();
            info.SerialNumber = "chk0000001";
            info.HostID = "0a1b2c3d4e5f";
            info.ActivationName = "sim.pro";
            info.ProductName = "Sim";
            info.LicenseSerialNumber = "LS-9";
            info.Version = "14.0";
            info.NumberOfActivations = 3;
            info.ServerName = "licsrv";
            info.Signature = new string('b', 60);

            // The empty slot between 14.0 and 3 and the three trailing ^ stand for fields left
            // unset above.
            Assert.Equal(Fold("CHK0000001^0A1B2C3D4E5F^sim.pro^SIM^LS-9^14.0^^3^LICSRV^" + new string('B', 60) + "^^^"), info.Checksum1);
            // Checksum2's fields are all unset, so it reduces to the fold of two empty fields
            // joined by ^.
            Assert.Equal(Fold("^"), info.Checksum2);

            string text = info.ActivationText;
            // The licence text is served: SERVER carries the server name and host ID, and the
            // INCREMENT ends permanent 3 with no HOSTID, because the host is bound through the
            // SERVER line.
            Assert.Contains("SERVER licsrv 0a1b2c3d4e5f\r\nUSE_SERVER\r\nVENDOR flexsvr", text);
            Assert.Contains("INCREMENT sim.pro flexsvr 14.0 permanent 3", text);
            Assert.DoesNotContain("HOSTID=", text);

            // With a signature like "short" in place of the 60-character one, no licence text is
            // produced.
            info.Signature = "short";
            Assert.Null(info.ActivationText);
        }

        [Fact]
        public void RehostCodeIsSixChosenDigitsOfTheHostAndSerialDigest()
        {
            // Expected code: the MD5 of the UTF-16 bytes of the upper-cased host ID followed by
            // the upper-cased serial, written as 32 upper-case hex digits. Six of those digits are
            // taken, at positions 0, 7, 12, 19, 24 and 31.
            RehostInfo info = new RehostInfo("ser0000001", "0a1b2c", "Sim", 1, "permanent", "14.0", string.Empty);
            byte[] hash = MD5.Create().ComputeHash(Encoding.Unicode.GetBytes("0A1B2C" + "SER0000001"));
            string hex = BitConverter.ToString(hash).Replace("-", "");
            string expected = new string(new[] { hex[0], hex[7], hex[12], hex[19], hex[24], hex[31] });
            Assert.Equal(expected, info.GenerateRehostCode());
        }

        [Fact]
        public void TransportFileKeepsHostIDsAndRehostsAndRefusesOtherFiles()
        {
            string path = Path.Combine(folder, "transport.xml");
            // The file is written by one instance and read back by a fresh one, so nothing carries
            // over in memory.
            TransportFile file = new TransportFile(path);
            file.HostIDList.Add(new HostIDInfo("0a1b2c3d4e5f", "eth0", HostIDType.Ethernet, false));
            RehostInfo rehost = new RehostInfo("TRA0000001", "0a1b2c3d4e5f", "Sim", 2, "permanent", "14.0", string.Empty);
            // The code is generated before the item is added, so the written file holds it and the
            // comparison after reading is meaningful.
            rehost.GenerateRehostCode();
            file.RehostList.Add(rehost);
            file.Write();

            TransportFile read = new TransportFile(path);
            read.Read();
            HostIDInfo host = Assert.Single(read.HostIDList);
            Assert.Equal("0a1b2c3d4e5f", host.HostID);
            Assert.Equal(HostIDType.Ethernet, host.Type);
            RehostInfo back = Assert.Single(read.RehostList);
            Assert.Equal("TRA0000001", back.SerialNumber);
            Assert.Equal(rehost.RehostCode, back.RehostCode);

            // Content that is not XML makes Read throw TransportFileException rather than a raw
            // XML exception.
            File.WriteAllText(path, "not xml");
            Assert.Throws<TransportFileException>(() => new TransportFile(path).Read());
        }
    }
}
