/*
 * Parses FlexNet licence files into LicenseItem objects and edits those files. ParseAll expands
 * each path, turning a folder into its *.lic files in name order, and skips a file it has already
 * parsed. ParseFile joins backslash-continued lines, has ParseLine turn each logical line into an
 * item, then copies the file's SERVER and VENDOR data onto every item. ParseUpgraded and
 * ParseForSerialAndHostID fill piles from that result, and the second also fills the selected
 * field. DeleteLines acts only on that field, so ParseForSerialAndHostID has to run first.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using TorvaZa.SolviTo.FTAParseHelper;

namespace TorvaZa.SolviTo.FTALicParser
{
    /// <summary>
    /// Reads the licence files of a search path (files, or folders of *.lic files) into licence
    /// items, selects the items of one serial number and host ID, removes their lines from the
    /// files and deletes files left without licences. Managed in place of the native parser of
    /// LicenseParser.cs, which is not in the build.
    /// </summary>
    public partial class LicenseParser : IDisposable
    {
        /// <summary>
        /// Each entry is a file or a folder. Until SetPaths is called the array is empty, so a
        /// parse finds no files and returns true.
        /// </summary>
        private string[] paths = new string[0];
        /// <summary>
        /// Filled by ParseForSerialAndHostID. DeleteLines clears it only after every file was
        /// rewritten, and Dispose clears it too.
        /// </summary>
        private readonly LicensePile selected = new LicensePile();
        /// <summary>
        /// Cleared at the start of each ParseAll, so it holds only the errors of the latest parse.
        /// </summary>
        private readonly List<LicenseParseError> errors = new List<LicenseParseError>();

        /// <summary>
        /// Holds one item per logical line, including blank and comment lines, so the line ranges
        /// of the items cover the whole file.
        /// </summary>
        private class ParsedFile
        {
            public string Path;
            public List<LicenseItem> Lines = new List<LicenseItem>();
        }

        public void SetPaths(string[] paths)
        {
            this.paths = paths ?? new string[0];
        }

        /// <summary>
        /// Fills the pile with the licence lines (FEATURE, INCREMENT, UPGRADE) of every file. An
        /// UPGRADE line that finds the line it upgrades (same feature and serial, version equal to
        /// its from-version) sets that line's UpgradedVersion instead of standing alone. Lines
        /// without a serial number come back as VAL__FORMAT_NO_SERIAL. False when a file can't be read.
        /// </summary>
        public bool ParseUpgraded(LicensePile pile)
        {
            // The pile is emptied before parsing, so a false return leaves it empty.
            pile.Clear();
            List<ParsedFile> files;
            if (!ParseAll(this.paths, out files))
            {
                return false;
            }
            foreach (ParsedFile file in files)
            {
                foreach (LicenseItem item in file.Lines)
                {
                    if (!IsLicenseLine(item))
                    {
                        continue;
                    }
                    if (item.Keyword == "UPGRADE")
                    {
                        // The search sees only items already in the pile. An UPGRADE line must
                        // therefore follow the line it upgrades, in the same file or an earlier
                        // one in path order; otherwise it is added as an item of its own. Example:
                        // FEATURE foo version 1.0 with serial S, then UPGRADE foo from 1.0 to 2.0
                        // with serial S gives one item, version 1.0, UpgradedVersion 2.0.
                        LicenseItem upgraded = pile.FindLast(delegate(LicenseItem i)
                        {
                            return i.Feature == item.Feature && i.Serial == item.Serial && i.Version == item.UpgradedVersion;
                        });
                        if (upgraded != null)
                        {
                            // The matched item keeps its own Version. A later UPGRADE from 2.0
                            // therefore matches it only if some other line in the pile has Version
                            // 2.0.
                            upgraded.UpgradedVersion = item.Version;
                            continue;
                        }
                    }
                    pile.Add(item);
                }
            }
            return true;
        }

        /// <summary>
        /// Fills the pile with the licence lines of the given serial number (exact) and host ID
        /// (case ignored; a line without HOSTID= takes its file's first SERVER host ID). These are
        /// the lines DeleteLines removes. False when a file can't be read.
        /// </summary>
        public bool ParseForSerialAndHostID(LicensePile pile, string serial, string hostID)
        {
            pile.Clear();
            // Reset before the parse, so a failed parse leaves nothing for DeleteLines.
            this.selected.Clear();
            List<ParsedFile> files;
            if (!ParseAll(this.paths, out files))
            {
                return false;
            }
            foreach (ParsedFile file in files)
            {
                foreach (LicenseItem item in file.Lines)
                {
                    // The serial is compared exactly. Lines without VENDOR_STRING have an empty
                    // Serial, so an empty serial argument selects them.
                    if (IsLicenseLine(item) && item.Serial == serial
                        && string.Equals(item.HostID, hostID, StringComparison.OrdinalIgnoreCase))
                    {
                        pile.Add(item);
                        this.selected.Add(item);
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Removes the physical lines of the items chosen by ParseForSerialAndHostID from their
        /// files. Null when every line was removed, else the error and the file it stopped in.
        /// </summary>
        public LicenseManglerError DeleteLines()
        {
            // This covers three cases: ParseForSerialAndHostID was never run, it found nothing, or
            // the lines were already deleted. The error carries no file name.
            if (this.selected.Count == 0)
            {
                return MakeError(MANGLERERROR.NoItemsError, null);
            }

            // Items are grouped by path with case ignored, so each file is read and rewritten
            // once.
            Dictionary<string, List<LicenseItem>> byFile = new Dictionary<string, List<LicenseItem>>(StringComparer.OrdinalIgnoreCase);
            foreach (LicenseItem item in this.selected)
            {
                if (!byFile.ContainsKey(item.FilePath))
                {
                    byFile[item.FilePath] = new List<LicenseItem>();
                }
                byFile[item.FilePath].Add(item);
            }

            // Files are handled one after another. An error returns at once, which leaves the
            // earlier files rewritten and selected unchanged.
            foreach (KeyValuePair<string, List<LicenseItem>> entry in byFile)
            {
                string[] lines;
                try
                {
                    // The file is read again here. The zero-based FirstLine and LastLine from
                    // ParseFile index into this array.
                    lines = File.ReadAllLines(entry.Key);
                }
                catch (FileNotFoundException)
                {
                    return MakeError(MANGLERERROR.LicenseOpenError, entry.Key);
                }
                catch (Exception)
                {
                    return MakeError(MANGLERERROR.ReadError, entry.Key);
                }

                bool[] drop = new bool[lines.Length];
                foreach (LicenseItem item in entry.Value)
                {
                    // the file is shorter than when it was parsed
                    if (item.LastLine >= lines.Length)
                    {
                        return MakeError(MANGLERERROR.PrematureEOFError, entry.Key);
                    }
                    for (int i = item.FirstLine; i <= item.LastLine; i++)
                    {
                        drop[i] = true;
                    }
                }

                // The kept lines go to a file named after the original plus .tmp, and an existing
                // file of that name is overwritten. UTF8Encoding(false) writes no byte-order mark.
                string temp = entry.Key + ".tmp";
                StreamWriter writer;
                try
                {
                    writer = new StreamWriter(temp, false, new UTF8Encoding(false));
                }
                catch (Exception)
                {
                    return MakeError(MANGLERERROR.TempOpenError, temp);
                }
                try
                {
                    for (int i = 0; i < lines.Length; i++)
                    {
                        if (!drop[i])
                        {
                            // Every kept line ends with CRLF, whatever line endings the file had
                            // before.
                            writer.Write(lines[i] + "\r\n");
                        }
                    }
                }
                catch (Exception)
                {
                    // The writer is disposed and the .tmp file stays on disk. The original file
                    // has not been touched at this point.
                    writer.Dispose();
                    return MakeError(MANGLERERROR.WriteError, temp);
                }
                try
                {
                    writer.Close();
                }
                catch (Exception)
                {
                    return MakeError(MANGLERERROR.CloseError, temp);
                }
                try
                {
                    // File.Move does not overwrite an existing file, so the original is deleted
                    // first. A failure in either step is reported as RenameError for the original
                    // path. After a failed Move the new content exists only in the .tmp file.
                    File.Delete(entry.Key);
                    File.Move(temp, entry.Key);
                }
                catch (Exception)
                {
                    return MakeError(MANGLERERROR.RenameError, entry.Key);
                }
            }
            // Cleared only after every file was rewritten, so a second call returns NoItemsError.
            this.selected.Clear();
            return null;
        }

        /// <summary>
        /// Deletes the licence files of the paths that hold no licence line (FEATURE, INCREMENT,
        /// UPGRADE, PACKAGE) any more. A file that only points at a server (SERVER without VENDOR)
        /// is kept.
        /// </summary>
        public void DeleteDeadFiles(string[] paths)
        {
            List<ParsedFile> files;
            // The result of ParseAll is not checked. If a file can't be read, only the files
            // parsed before it are considered. The call also resets errors.
            ParseAll(paths, out files);
            foreach (ParsedFile file in files)
            {
                bool hasLicense = false;
                bool hasServer = false;
                bool hasVendor = false;
                foreach (LicenseItem item in file.Lines)
                {
                    // Example: a file holding only SERVER and USE_SERVER is kept. A file with
                    // SERVER and VENDOR but no licence line is deleted, and so is a file of only
                    // comments or an empty file.
                    hasLicense |= IsLicenseLine(item) || item.Keyword == "PACKAGE";
                    hasServer |= item.Keyword == "SERVER";
                    hasVendor |= item.Keyword == "VENDOR" || item.Keyword == "DAEMON";
                }
                if (!hasLicense && !(hasServer && !hasVendor))
                {
                    try
                    {
                        // A file that can't be deleted is left in place without any report.
                        File.Delete(file.Path);
                    }
                    catch (Exception)
                    {
                    }
                }
            }
        }

        public bool GetParseExceptionList(List<LicenseParseError> list)
        {
            // The errors are appended to the caller's list, which is not cleared first. The result
            // is true when the last parse logged any error.
            list.AddRange(this.errors);
            return this.errors.Count > 0;
        }

        public void Dispose()
        {
            this.selected.Clear();
            GC.SuppressFinalize(this);
        }

        private static LicenseManglerError MakeError(MANGLERERROR error, string filename)
        {
            LicenseManglerError e = new LicenseManglerError();
            e.Error = error;
            e.Filename = filename;
            return e;
        }

        private static bool IsLicenseLine(LicenseItem item)
        {
            // Keyword is null for invalid lines, so such a line never counts. PACKAGE is left out
            // here and added separately by DeleteDeadFiles.
            return item.Keyword == "FEATURE" || item.Keyword == "INCREMENT" || item.Keyword == "UPGRADE";
        }

        private bool ParseAll(string[] searchPaths, out List<ParsedFile> files)
        {
            this.errors.Clear();
            files = new List<ParsedFile>();
            // Holds the full paths already parsed, compared with case. A file named directly and
            // also through its folder is parsed only once.
            List<string> seen = new List<string>();
            foreach (string path in searchPaths)
            {
                if (string.IsNullOrEmpty(path))
                {
                    continue;
                }
                List<string> names = new List<string>();
                // A path that is neither an existing folder nor an existing file is skipped
                // without an error.
                if (Directory.Exists(path))
                {
                    string[] found = Directory.GetFiles(path, "*.lic");
                    // Sorting ignores case, so the file order, and with it which UPGRADE finds its
                    // line, does not depend on the order the file system lists files in.
                    Array.Sort(found, StringComparer.OrdinalIgnoreCase);
                    names.AddRange(found);
                }
                else if (File.Exists(path))
                {
                    names.Add(path);
                }
                foreach (string name in names)
                {
                    string full = Path.GetFullPath(name);
                    if (seen.Contains(full))
                    {
                        continue;
                    }
                    seen.Add(full);
                    ParsedFile file = ParseFile(full);
                    if (file == null)
                    {
                        // One unreadable file stops the whole parse with false. The files
                        // collected before it are still returned through the out list.
                        return false;
                    }
                    files.Add(file);
                }
            }
            return true;
        }

        private ParsedFile ParseFile(string path)
        {
            string[] lines;
            try
            {
                lines = File.ReadAllLines(path);
            }
            catch (Exception)
            {
                return null;
            }

            ParsedFile file = new ParsedFile();
            file.Path = path;
            List<LicenseItem> servers = new List<LicenseItem>();
            string vendor = string.Empty;

            int i = 0;
            while (i < lines.Length)
            {
                // first is the zero-based index of the logical line's first physical line. After
                // the loop, i is one past its last physical line.
                int first = i;
                StringBuilder logical = new StringBuilder();
                string line = lines[i];
                // a trailing backslash continues the line on the next one
                while (line.TrimEnd().EndsWith("\\") && i + 1 < lines.Length)
                {
                    string trimmed = line.TrimEnd();
                    // The backslash is dropped and one space joins the parts. Example: "FEATURE a
                    // \" followed by "vendor 1.0" gives "FEATURE a  vendor 1.0", and the tokenizer
                    // collapses the double space. A backslash on the file's last line stays as
                    // text.
                    logical.Append(trimmed.Substring(0, trimmed.Length - 1)).Append(' ');
                    line = lines[++i];
                }
                logical.Append(line);
                i++;

                // The line number is one-based for error reports. FirstLine and LastLine stay
                // zero-based for DeleteLines.
                LicenseItem item = ParseLine(logical.ToString(), path, first + 1);
                item.FilePath = path;
                item.FirstLine = first;
                item.LastLine = i - 1;
                // Keeps the physical lines, backslashes included, joined with CRLF.
                item.GetRawLine = string.Join("\r\n", lines, first, i - first);
                if (item.Keyword == "SERVER")
                {
                    servers.Add(item);
                }
                else if (item.Keyword == "VENDOR" || item.Keyword == "DAEMON")
                {
                    // When a file has several VENDOR or DAEMON lines, the last one is used for the
                    // whole file.
                    vendor = item.VendorDaemon;
                }
                file.Lines.Add(item);
            }

            // the SERVER lines and the VENDOR line belong to every line of the file
            foreach (LicenseItem item in file.Lines)
            {
                // Every item, comment and SERVER lines included, gets the first three SERVER lines
                // of its file. A fourth SERVER line and any later ones are not copied.
                item.Server1 = servers.Count > 0 ? servers[0].Server1 : string.Empty;
                item.HostID1 = servers.Count > 0 ? servers[0].HostID1 : string.Empty;
                item.Port1 = servers.Count > 0 ? servers[0].Port1 : string.Empty;
                item.Server2 = servers.Count > 1 ? servers[1].Server1 : string.Empty;
                item.HostID2 = servers.Count > 1 ? servers[1].HostID1 : string.Empty;
                item.Port2 = servers.Count > 1 ? servers[1].Port1 : string.Empty;
                item.Server3 = servers.Count > 2 ? servers[2].Server1 : string.Empty;
                item.HostID3 = servers.Count > 2 ? servers[2].HostID1 : string.Empty;
                item.Port3 = servers.Count > 2 ? servers[2].Port1 : string.Empty;
                // Only items with no vendor of their own, such as SERVER and comment lines, take
                // the file's VENDOR name.
                if (string.IsNullOrEmpty(item.VendorDaemon))
                {
                    item.VendorDaemon = vendor;
                }
                // A licence line with no HOSTID= takes the first SERVER's host ID, or stays empty
                // when the file has no SERVER line.
                if (IsLicenseLine(item) && string.IsNullOrEmpty(item.HostID))
                {
                    item.HostID = item.HostID1;
                }
            }
            return file;
        }

        private LicenseItem ParseLine(string text, string path, int lineNum)
        {
            // Every string field starts empty, so the code that reads the items never meets null
            // in them.
            LicenseItem item = NewItem();
            string trimmed = text.Trim();
            if (trimmed.Length == 0)
            {
                item.LineType = LicenseItem.ParsedLineType.WhiteSpace;
                return item;
            }
            if (trimmed.StartsWith("#"))
            {
                item.LineType = LicenseItem.ParsedLineType.Comment;
                return item;
            }

            List<string> tokens = Tokenize(trimmed);
            // The keyword is matched without case and stored in upper case, so a line starting
            // with "feature" counts as FEATURE.
            string keyword = tokens[0].ToUpperInvariant();
            item.Keyword = keyword;
            item.LineType = LicenseItem.ParsedLineType.Flexnet;

            // number of positional fields after the keyword
            int positional;
            switch (keyword)
            {
                case "SERVER":
                    positional = 2;
                    break;
                case "VENDOR":
                case "DAEMON":
                    positional = 1;
                    break;
                case "USE_SERVER":
                    positional = 0;
                    break;
                case "FEATURE":
                case "INCREMENT":
                    positional = 5;
                    break;
                case "UPGRADE":
                    // The extra positional field is the from-version, which comes before the
                    // version.
                    positional = 6;
                    break;
                case "PACKAGE":
                    positional = 3;
                    break;
                default:
                    // Unknown keywords are logged as errors but still become items, so their lines
                    // keep their place in the file's line list.
                    item.LineType = LicenseItem.ParsedLineType.Invalid;
                    item.Keyword = null;
                    AddError("Unknown line", path, lineNum, text);
                    return item;
            }
            // Example: "FEATURE foo vendor 1.0 permanent" has 4 values after the keyword, fewer
            // than 5, so it becomes Invalid with "Missing value".
            if (tokens.Count - 1 < positional)
            {
                item.LineType = LicenseItem.ParsedLineType.Invalid;
                item.Keyword = null;
                AddError("Missing value", path, lineNum, text);
                return item;
            }

            Dictionary<string, string> attributes = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            // Tokens after the positional ones are attributes. "KEY=value" is stored with its
            // quotes removed, and a bare word is stored with an empty value. A repeated key keeps
            // its last value, and a token starting with "=" is stored whole as a key.
            for (int t = 1 + positional; t < tokens.Count; t++)
            {
                string token = tokens[t];
                int eq = token.IndexOf('=');
                if (eq > 0)
                {
                    attributes[token.Substring(0, eq)] = Unquote(token.Substring(eq + 1));
                }
                else
                {
                    attributes[token] = string.Empty;
                }
            }

            switch (keyword)
            {
                case "SERVER":
                    item.Server1 = tokens[1];
                    item.HostID1 = tokens[2];
                    // The third value is the port only when it has no "=". "SERVER host id 27000"
                    // gives Port1 27000, while "SERVER host id PORT=27000" leaves the port empty.
                    item.Port1 = tokens.Count > 3 && tokens[3].IndexOf('=') < 0 ? tokens[3] : string.Empty;
                    break;
                case "VENDOR":
                case "DAEMON":
                    item.VendorDaemon = tokens[1];
                    break;
                case "PACKAGE":
                    item.Feature = tokens[1];
                    item.VendorDaemon = tokens[2];
                    item.Version = tokens[3];
                    item.Components = Get(attributes, "COMPONENTS");
                    item.Options = Get(attributes, "OPTIONS");
                    break;
                case "FEATURE":
                case "INCREMENT":
                case "UPGRADE":
                    int n = 1;
                    item.Feature = tokens[n++];
                    item.VendorDaemon = tokens[n++];
                    if (keyword == "UPGRADE")
                    {
                        // the version upgraded from, matched by ParseUpgraded
                        item.UpgradedVersion = tokens[n++];
                    }
                    item.Version = tokens[n++];
                    item.ExpiryDate = tokens[n++];
                    int quantity;
                    // A count that is not a number, such as "uncounted", gives Quantity 0.
                    item.Quantity = int.TryParse(tokens[n++], out quantity) ? quantity : 0;
                    item.Serial = Get(attributes, "VENDOR_STRING");
                    item.HostID = Get(attributes, "HOSTID");
                    item.UniqueID = Get(attributes, "SN");
                    item.StartDate = Get(attributes, "START");
                    item.Issuer = Get(attributes, "ISSUER");
                    item.Options = Get(attributes, "OPTIONS");
                    item.Components = Get(attributes, "COMPONENTS");
                    string vendorInfo = Get(attributes, "vendor_info");
                    // A value starting with PRODUCT_NAME: gives the rest of the value as
                    // ProductName; any other value is used whole. The key itself is matched
                    // without case.
                    item.ProductName = vendorInfo.StartsWith("PRODUCT_NAME:") ? vendorInfo.Substring("PRODUCT_NAME:".Length) : vendorInfo;
                    item.IsBorrowOk = attributes.ContainsKey("BORROW");
                    int hours;
                    // BORROW alone sets IsBorrowOk and leaves BorrowHours at 0. BORROW=168 gives
                    // 168.
                    item.BorrowHours = int.TryParse(Get(attributes, "BORROW"), out hours) ? hours : 0;
                    item.IsTerminalServerOk = attributes.ContainsKey("TS_OK");
                    if (item.Serial.Length == 0)
                    {
                        // The line keeps its keyword, so it still counts as a licence line in
                        // ParseUpgraded and DeleteDeadFiles.
                        item.LineType = LicenseItem.ParsedLineType.VAL__FORMAT_NO_SERIAL;
                    }
                    break;
            }
            return item;
        }

        private void AddError(string error, string path, int lineNum, string text)
        {
            LicenseParseError e = new LicenseParseError();
            e.Error = error;
            e.Filename = path;
            e.LineNum = lineNum;
            // This is the logical line, with its continued lines joined, and lineNum is its first
            // physical line.
            e.Line = text;
            this.errors.Add(e);
        }

        private static LicenseItem NewItem()
        {
            LicenseItem item = new LicenseItem();
            item.Serial = item.Feature = item.ExpiryDate = item.Version = item.HostID = string.Empty;
            item.VendorDaemon = item.Options = item.ProductName = item.FilePath = item.UpgradedVersion = string.Empty;
            item.GetRawLine = item.Server1 = item.Server2 = item.Server3 = string.Empty;
            item.HostID1 = item.HostID2 = item.HostID3 = item.Port1 = item.Port2 = item.Port3 = string.Empty;
            item.Issuer = item.UniqueID = item.Components = item.StartDate = string.Empty;
            return item;
        }

        private static string Get(Dictionary<string, string> attributes, string key)
        {
            string value;
            return attributes.TryGetValue(key, out value) ? value : string.Empty;
        }

        private static string Unquote(string value)
        {
            // Quotes are stripped only when they stand at both ends, so a lone quote character
            // stays.
            if (value.Length >= 2 && value[0] == '"' && value[value.Length - 1] == '"')
            {
                return value.Substring(1, value.Length - 2);
            }
            return value;
        }

        /// <summary>
        /// Splits on white space; double quotes keep spaces inside one token.
        /// </summary>
        private static List<string> Tokenize(string text)
        {
            List<string> tokens = new List<string>();
            StringBuilder current = new StringBuilder();
            bool quoted = false;
            foreach (char c in text)
            {
                if (c == '"')
                {
                    // The quote stays in the token, and Unquote removes it later from attribute
                    // values. Example: vendor_info="A B" is one token. An unclosed quote runs to
                    // the end of the line.
                    quoted = !quoted;
                    current.Append(c);
                }
                else if (char.IsWhiteSpace(c) && !quoted)
                {
                    if (current.Length > 0)
                    {
                        tokens.Add(current.ToString());
                        current.Length = 0;
                    }
                }
                else
                {
                    current.Append(c);
                }
            }
            // The last token is added here. ParseLine passes only trimmed, non-empty text, so
            // tokens[0] always exists.
            if (current.Length > 0)
            {
                tokens.Add(current.ToString());
            }
            return tokens;
        }
    }
}
