/*
 * Validates and localizes an XML configuration listing process and port exceptions, then formats
 * it or error lists as HTML or text through embedded XSLT resources, and updates DCOM restrictions
 * in the registry. ValidateAndLocalize chains a schema validator, a localizing transform and four
 * visitor callbacks in a Lattice. The callbacks resolve pathName attributes through
 * ResolvePathName, which handles shell-folder tokens via PathLookups and SHGetFolderPath and HKLM
 * registry values. They drop entries whose files, keys or ports fail the checks and record each
 * problem in the static ResolvePathWarnings and ResolvePortWarnings. Those collectors are cleared
 * at the start of each ValidateAndLocalize call and turned into markup only after the lattice has
 * run, so they are shared state between calls.
 */
using System;
using System.Xml;
using System.Xml.Schema;
using XFormz;
using System.Diagnostics;
using System.Threading;
using System.IO;
using System.Reflection;
using System.Globalization;
using System.Resources;
using System.Collections;
using System.Runtime.InteropServices;
using System.Text;
using Win32Security;
using Microsoft.Win32;

namespace SolviTo.WFCU
{
    /// <summary>
    /// Stateless static helpers. The only state is the three static collectors at the end of the
    /// class, which hold results between the steps of ValidateAndLocalize.
    /// </summary>
    public class WFCUHelpers
    {
        #region String constants

        #region XML Schema locators

        private const string xsdWFCUSchema = @"WFCU.WFCU.xsd";

        #endregion

        #region XSLT locators

        private const string xsltLocalize = @"WFCU.WFCULocalize.xslt";
        private const string xsltFormatTopics = @"WFCU.WFCUTopics.xslt";
        private const string xsltFormatHTML = @"WFCU.WFCUFormat.xslt";
        private const string xsltFormatText = @"WFCU.WFCUText.xslt";
        private const string xsltErrorTransform = @"WFCU.ErrorTable.xslt";

        #endregion

        #region Error Localization

        /// <summary>
        /// Namespace of the ErrorList, Title, Error and Message elements built by
        /// CreateMarkupFromStrings. The "e" prefix below is declared for it on the root element.
        /// </summary>
        private const string xmlErrorNamespace = @"urn://www.solvito.net/schema/2004/WFCU/Errors";
        private const string xmlErrorPrefix = "e";
        private const string xmlErrorList = "ErrorList";
        private const string xmlErrorTag = "Error";
        private const string xmlErrorMessage = "Message";
        private const string xmlErrorTitle = "Title";

        #endregion

        #region Namespace Definitions

        /// <summary>
        /// Elements of the configuration must be in this namespace for the "x:" and "w:" XPath
        /// queries in ValidateAndLocalize to match them. Results markup added by
        /// PathResolutionWarnings uses the FAQ namespace and prefix instead.
        /// </summary>
        public const string WFCUNamespaceURI = "urn://www.solvito.net/schema/2004/WFCU";
        public const string FAQNamespaceURI = "urn://www.solvito.net/schema/2004/WFCU/Results";
        public const string WFCUNamespacePrefix = "w";
        public const string FAQNamespacePrefix = "faq";

        #endregion

        #region Tags

        //Actuals
        public const string tagFirewallConfig = "FirewallConfig";
        public const string tagProcessException = "ProcessException";
        public const string tagProcessExceptionList = "ProcessExceptionList";
        public const string tagLimits = "Limits";
        public const string tagIISWebService = "IISWebServiceConfig";
        public const string tagDisplay = "DisplayName";
        public const string tagDescription = "Description";

        //Attributes
        public const string attrenableAnon = "enableAnon";
        public const string attrPathName = "pathName";
        public const string attrID = "id";

        public const string tagPortException = "PortException";
        public const string tagPortExceptionList = "PortExceptionList";
        public const string attrPortType = "portType";
        public const string attrPortNumber = "portNumber";

        public const string tagICMPException = "ICMPException";
        public const string tagICMPExceptionList = "ICMPExceptionList";
        public const string tagQuestion = "Question";
        public const string tagWFCU = "WFCU";
        public const string tagAnswer = "Answer";
        public const string attrCommand = "command";
        public const string ICMPEcho = "Echo";
        public const string ICMPSourceQuench = "SourceQuench";
        public const string ICMPRedirect = "Redirect";
        public const string ICMPDestUnreachable = "DestinationUnreachable";
        public const string ICMPRouterRequest = "RouterRequest";
        public const string ICMPTimeExceeded = "Time Exceeded";
        public const string ICMPParamProblem = "ParameterProblem";
        public const string ICMPMaskRequest = "MaskRequest";
        public const string ICMPTimestampRequest = "TimestampRequest";
        public const string ICMPPacketToBig = "PacketToBig";

        #endregion

        #region Parameters

        #region schema attributes

        /// <summary>
        /// Attribute names read with GetNamedItem(name, String.Empty), so the attributes must carry
        /// no namespace. A missing attribute gives null, and reading its Value then throws
        /// NullReferenceException.
        /// </summary>
        private const string attribTreatAs = "treatAs";
        private const string attribPathName = "pathName";
        private const string attribId = "id";
        private const string attribPortNumber = "portNumber";
        private const string attribPortType = "portType";

        #endregion

        #region xml values

        /// <summary>
        /// Values of the treatAs attribute that ResolvePathName dispatches on. Any other value
        /// makes it throw InvalidOperationException, which the callbacks do not catch.
        /// </summary>
        private const string absFilePath = "absFilePath";
        private const string absFileRegKey = "absFileRegKey";
        private const string absFolderPath = "absFolderPath";
        private const string absFolderRegKey = "absFolderRegKey";
        private const string relFilePath = "relFilePath";
        private const string relFileRegKey = "relFileRegKey";

        #endregion

        #region path normalization - constants

        /// <summary>
        /// Registry pathName values have the form HKLM\&lt;key path&gt;:&lt;value name&gt;.
        /// ResolvePathName only reads the registry when the text starts with the exact,
        /// case-sensitive HKLM\ prefix and contains this delimiter.
        /// </summary>
        internal const char charRegKeyDelimiter = ':';
        internal const string LocalMachineHive = @"HKLM\";
        internal const char charPathDelim = '\\';

        #endregion


        #endregion

        #region String constants specific to XSLTs

        #region String constants that are parameters to XSLTs

        /// <summary>
        /// XSLT parameter names. FormatWFCUasHTML passes the same names as literals, so a change to
        /// a stylesheet parameter must be made in both places.
        /// </summary>
        private const string xslParamLangTarget = "langTarget";
        private const string xslParamProcessesTopicTitle = "topicProcesses";
        private const string xslParamPortsTopicTitle = "topicPorts";
        private const string xslParamICMPTopicTitle = "topicICMPCommands";

        #endregion

        #endregion

        #endregion

        #region ShellConstants

        /// <summary>
        /// P/Invoke for the shell folder lookup. ResolveShellPathName passes no owner window, no
        /// token and no flags, and the folder path is written into the StringBuilder.
        /// </summary>
        [DllImport("shell32", EntryPoint = "SHGetFolderPath")]
        public static extern int SHGetFolderPath(
            int hwndOwner, int nFolder, int hToken, int dwFlags, System.Text.StringBuilder pszPath);

        #endregion

        #region Helper prototypes

        #region Path Verification

        /// <summary>
        /// Visitor callback for every ProcessException element. It rewrites pathName in place to
        /// the resolved absolute path and sets treatAs to absFilePath. An element whose file does
        /// not exist, or whose registry key cannot be resolved, is recorded as a warning and
        /// removed from its parent.
        /// </summary>
        internal static void ResolveAbsPathnameOp(SimpleVisitor v, XmlNodeList nodes)
        {
            // for each node
            foreach (XmlNode node in nodes)
            {
                XmlNode parentNode, treatAsNode, pathNameNode;
                XmlAttributeCollection nodeAttributeCollection = node.Attributes;

                // get the treatAs and pathName attribute
                treatAsNode = nodeAttributeCollection.GetNamedItem(attribTreatAs, String.Empty);
                // Both attributes are required here. If either is missing, its node is null and
                // this line or the pathName read throws.
                string treatAs = treatAsNode.Value;

                pathNameNode = nodeAttributeCollection.GetNamedItem(attribPathName, String.Empty);
                string pathName = pathNameNode.Value;

                try
                {
                    // Resolution happens before treatAs is overwritten, because ResolvePathName
                    // needs the original treatAs value to choose the lookup.
                    pathNameNode.Value = ResolvePathName(treatAs, pathName);
                    treatAsNode.Value = absFilePath;

                    // on a 64-bit OS, if the path contains inetinfo.exe, disable the wow64 redirect
                    // in order to ensure that the check for file...exists doesn't fail because of
                    // redirect to "\SysWow64\inetsrv\" paths and the existence checks fail
                    IntPtr wow64RedirectionDisabled = new IntPtr();
                    // The check uses the original pathName rather than the resolved one.
                    // Redirection is turned off only for the File.Exists test and turned back on
                    // by the matching test below.
                    if (Wow64RedirectionHelper.Is64BitOS() && pathName.Contains("inetinfo.exe"))
                    {
                        Wow64RedirectionHelper.Wow64DisableWow64FsRedirection(ref wow64RedirectionDisabled);
                    }
                    // The existence test uses the resolved value just written to the attribute.
                    // With redirection turned off for inetinfo.exe, it sees the native system
                    // folder rather than the redirected one.
                    if (!File.Exists(pathNameNode.Value))
                    {
                        // The warning records the resolved path, which is the path shown later in
                        // the generated markup and logged event.
                        ResolvePathWarnings.AddPath(pathNameNode.Value);
                        // remove the node from the document for later processing
                        parentNode = node.ParentNode;
                        parentNode.RemoveChild(node);

                    }
                    // on a 64-bit OS, if the path contains inetinfo.exe, re-enable the wow64 redirect
                    if (Wow64RedirectionHelper.Is64BitOS() && pathName.Contains("inetinfo.exe"))
                    {
                        Wow64RedirectionHelper.Wow64RevertWow64FsRedirection(wow64RedirectionDisabled);
                    }
                }
                catch (RegKeyWarningException regkeyException)
                {
                    // The exception message is the HKLM key text that could not be read. The node
                    // is removed, so a failed registry lookup never leaves an unresolved entry
                    // behind.
                    ResolvePathWarnings.AddRegKey(regkeyException.Message);
                    // remove the node from the document for later processing
                    parentNode = node.ParentNode;
                    parentNode.RemoveChild(node);
                }
            }
        }

        /// <summary>
        /// Visitor callback for each ProcessExceptionBasePath element. It resolves the base path,
        /// then resolves each child's pathName relative to it. For each combined path that exists,
        /// it appends a new ProcessException element with that absolute path and treatAs
        /// absFilePath to the base element's parent, and it copies the child's inner XML into it.
        /// Missing files and unresolvable keys become warnings. The base element itself is left in
        /// the document.
        /// </summary>
        internal static void ResolveBaseRelPathnameOp(SimpleVisitor v, XmlNodeList nodes)
        {
            foreach (XmlNode processExceptionBasePathNode in nodes)
            {
                XmlNode treatAsNode, pathNameNode, subRelPathNode;
                XmlElement processException;
                XmlAttribute attribute;
                XmlNodeList subRelPathNodes;
                XmlAttributeCollection nodeAttributeCollection = processExceptionBasePathNode.Attributes;
                XmlNode parentNode = processExceptionBasePathNode.ParentNode;
                subRelPathNodes = processExceptionBasePathNode.ChildNodes;

                string treatAs, pathName;
                // Used to normalize the joint between base and child paths. Trailing backslashes
                // are stripped from the base and leading ones from the child, so exactly one
                // separator remains.
                char[] trimChars = new char[1] {'\\'};
                // Marker for a base path that could not be resolved. Children are then still
                // resolved, but no file check is made and no element is added for them.
                string unknownPath = "<unknown>" + @"\";

                // get the treatAs and pathName attribute
                treatAsNode = nodeAttributeCollection.GetNamedItem(attribTreatAs, String.Empty);
                treatAs = treatAsNode.Value;
                Trace.WriteLine(treatAsNode.Value);

                pathNameNode = nodeAttributeCollection.GetNamedItem(attribPathName, String.Empty);
                pathName = pathNameNode.Value;
                Trace.WriteLine(pathNameNode.Value);

                try
                {
                    // The base gets exactly one trailing backslash. For example, "C:\App\\" is
                    // trimmed to "C:\App" and becomes "C:\App\", while "C:\App" also becomes
                    // "C:\App\".
                    pathName = ResolvePathName(treatAs, pathName);
                    pathName = pathName.TrimEnd(trimChars);
                    pathName += @"\";

                }
                catch (RegKeyWarningException regkeyException)
                {
                    ResolvePathWarnings.AddRegKey(regkeyException.Message);
                    pathName = unknownPath;
                }

                // ChildNodes yields every direct child. Each one is expected to be an element
                // carrying treatAs and pathName attributes.
                foreach (XmlNode relPathNode in subRelPathNodes)
                {
                    string subPathName;

                    nodeAttributeCollection = relPathNode.Attributes;
                    treatAsNode = nodeAttributeCollection.GetNamedItem(attribTreatAs, String.Empty);
                    treatAs = treatAsNode.Value;
                    Trace.WriteLine(treatAsNode.Value);

                    subRelPathNode = nodeAttributeCollection.GetNamedItem(attribPathName, String.Empty);
                    subPathName = subRelPathNode.Value;
                    Trace.WriteLine(subRelPathNode.Value);

                    try
                    {
                        subPathName = ResolvePathName(treatAs, subPathName);
                        // Example: a child path "\bin\a.exe" becomes "bin\a.exe", and with base
                        // "C:\App\" the full path is "C:\App\bin\a.exe".
                        subPathName = subPathName.TrimStart(trimChars);
                        if (pathName != unknownPath)
                        {
                            string fullPath = pathName + subPathName;

                            if (!File.Exists(fullPath))
                            {
                                ResolvePathWarnings.AddPath(fullPath);
                            }
                            else
                            {
                                // The new element is created in the configuration namespace so
                                // that the later ProcessException query and the stylesheets treat
                                // it like any directly listed exception.
                                processException = v.Document.CreateElement(tagProcessException, WFCUNamespaceURI);

                                attribute = v.Document.CreateAttribute(attribPathName);
                                attribute.Value = fullPath;
                                processException.SetAttributeNode(attribute);

                                attribute = v.Document.CreateAttribute(attribTreatAs);
                                attribute.Value = absFilePath;
                                processException.SetAttributeNode(attribute);

                                Trace.WriteLine(relPathNode.InnerXml);
                                // Setting InnerXml copies the child's content as markup text, so
                                // any nested elements are reparsed into the new element rather
                                // than moved.
                                processException.InnerXml = relPathNode.InnerXml;

                                parentNode.AppendChild(processException);
                            }
                        }
                    }
                    catch (RegKeyWarningException regkeyException)
                    {
                        ResolvePathWarnings.AddRegKey(regkeyException.Message);
                    }
                }
            }
        }

        /// <summary>
        /// Visitor callback for ProcessExceptionRelPath elements directly under a
        /// ProcessExceptionList. Each one is resolved against the base directory given by the
        /// global "B" option. When the combined file exists, the element is replaced in place by an
        /// absolute ProcessException element. Otherwise the element is removed and the path is
        /// recorded as a warning.
        /// </summary>
        internal static void ResolveRelPathnameOp(SimpleVisitor v, XmlNodeList nodes)
        {
            XmlNode finalNode, treatAsNode, pathNameNode;
            XmlElement processException;
            XmlAttribute attribute;
            XmlAttributeCollection nodeAttributeCollection;
            string treatAs, pathName, base_Pathname, final_Pathname, checkPath;
            string pathDelim = @"\";

            // With no matches there is nothing to do, and the option lookup below is skipped.
            if (nodes.Count == 0)
            {
                /* no relPathException tags were found */
                return;
            }

            char[] trimChars = pathDelim.ToCharArray();

            // verify that there's something in the global Options manager for the -B parameter
            base_Pathname = String.Empty;
            // Without a "B" option, base_Pathname stays empty. Every entry then fails the check
            // below, is reported with just its relative path, and is removed.
            bool basePathExist = OptionsMgr.GlobalInstance.ContainsKey("B");
            if (basePathExist)
            {
                // get the "B" from the table
                int index = OptionsMgr.GlobalInstance.IndexOfKey("B");
                // The option value is turned into text with ToString. For example, "D:\Build\" and
                // "D:\Build" both become "D:\Build\" after the trim and append below.
                base_Pathname = OptionsMgr.GlobalInstance.GetByIndex(index).ToString();

                // remove the backslash
                base_Pathname = base_Pathname.TrimEnd(trimChars);
                base_Pathname += pathDelim;
            }

            foreach (XmlNode node in nodes)
            {
                nodeAttributeCollection = node.Attributes;
                finalNode = node.ParentNode;

                treatAsNode = nodeAttributeCollection.GetNamedItem(attribTreatAs, String.Empty);
                treatAs = treatAsNode.Value;
                Trace.WriteLine(treatAsNode.Value);

                pathNameNode = nodeAttributeCollection.GetNamedItem(attribPathName, String.Empty);
                pathName = pathNameNode.Value;
                Trace.WriteLine(pathNameNode.Value);

                try
                {
                    final_Pathname = ResolvePathName(treatAs, pathName);
                    // Leading backslashes are dropped so the join has one separator. For example,
                    // "\bin\tool.exe" with base "D:\Build\" gives "D:\Build\bin\tool.exe".
                    final_Pathname = final_Pathname.TrimStart(trimChars);
                    checkPath = base_Pathname + final_Pathname;
                    if (basePathExist && File.Exists(checkPath))
                    {
                        processException = v.Document.CreateElement(tagProcessException, WFCUNamespaceURI);

                        attribute = v.Document.CreateAttribute(attribPathName);
                        attribute.Value = base_Pathname + final_Pathname;
                        processException.SetAttributeNode(attribute);

                        attribute = v.Document.CreateAttribute(attribTreatAs);
                        attribute.Value = absFilePath;
                        processException.SetAttributeNode(attribute);

                        Trace.WriteLine(node.InnerXml);
                        processException.InnerXml = node.InnerXml;

                        // ReplaceChild keeps the new element at the same position in the list as
                        // the relative entry it stands for.
                        finalNode.ReplaceChild(processException, node);
                    }
                    else
                    {
                        ResolvePathWarnings.AddPath(checkPath);
                        finalNode.RemoveChild(node);
                    }
                }
                catch (RegKeyWarningException regkeyException)
                {
                    // On a registry failure the relative element is left in the document
                    // unchanged. This is unlike ResolveAbsPathnameOp, which removes the element.
                    ResolvePathWarnings.AddRegKey(regkeyException.Message);
                }
            }
        }

        /// <summary>
        /// Maps a treatAs kind and a pathName to a usable path. relFilePath is returned unchanged.
        /// The absolute kinds expand a leading shell-folder token. The registry kinds read a string
        /// value under HKLM and then expand that value the same way. Any empty registry result
        /// throws RegKeyWarningException, which callers turn into a warning.
        /// </summary>
        internal static string ResolvePathName(string treatAs, string pathName)
        {
            string result = String.Empty;

            switch (treatAs)
            {
                case relFilePath:
                    result = pathName;
                    break;
                case absFilePath:
                case absFolderPath:
                    result = ResolveShellPathName(pathName);
                    break;
                case relFileRegKey:
                case absFileRegKey:
                case absFolderRegKey:
                    // tweak the behavior of the comparators in this case
                    if (pathName.StartsWith(LocalMachineHive))
                    {
                        // remove the HKLM part of the string
                        pathName = pathName.Remove(0, LocalMachineHive.Length);

                        // Example: "HKLM\SOFTWARE\Vendor\App:InstallPath" has its prefix removed,
                        // leaving "SOFTWARE\Vendor\App:InstallPath". It then splits at the first
                        // ':' into key "SOFTWARE\Vendor\App" and value name "InstallPath".
                        int delimIndex = pathName.IndexOf(charRegKeyDelimiter);
                        if (delimIndex != -1)
                        {
                            // This substring still starts with the ':' delimiter, which the
                            // Remove(0, 1) below strips off.
                            string valueName = pathName.Substring(delimIndex);
                            string keyName = pathName.Substring(0, delimIndex);

                            // The key is opened read-only. A missing key gives null, and a missing
                            // value gives null, so both lead to the exception below rather than to
                            // an error from the registry API.
                            RegistryKey key = Registry.LocalMachine.OpenSubKey(keyName);
                            valueName = valueName.Remove(0, 1);
                            if (key != null)
                            {
                                // The value is cast to string, so a value of any other type, such
                                // as a DWORD, throws InvalidCastException, which is not a
                                // RegKeyWarningException.
                                string pathNameAttribute = (string)key.GetValue(valueName);
                                if (pathNameAttribute != null)
                                {
                                    result = ResolveShellPathName(pathNameAttribute);
                                }
                            }
                        }
                    }
                    if ((result == null) ||
                        (result == String.Empty))
                    {
                        // The message puts back the HKLM\ prefix on the stripped name. For input
                        // that lacked the prefix, the prefix is added to the original text.
                        throw new RegKeyWarningException(LocalMachineHive + pathName);
                    }
                    break;
                default:
                    throw new System.InvalidOperationException(
                        String.Format("treatAs = {0} is not a recognized value", treatAs));
            }
            return result;
        }

        #endregion

        #region Port Verification

        /// <summary>
        /// Visitor callback for every PortException element. A port number outside 1 to 65535, or a
        /// port type other than exactly "TCP" or "UDP", makes the element be recorded as a port
        /// warning and removed from its parent.
        /// </summary>
        internal static void VerifyPorts(SimpleVisitor v, XmlNodeList nodes)
        {
            // for each node
            foreach (XmlNode node in nodes)
            {
                XmlNode parentNode, idNode, portNumberNode, portTypeNode;
                XmlAttributeCollection nodeAttributeCollection = node.Attributes;

                //get the id
                idNode = nodeAttributeCollection.GetNamedItem(attribId, String.Empty);
                string id = idNode.Value;

                // get the portNumber attribute
                portNumberNode = nodeAttributeCollection.GetNamedItem(attribPortNumber, String.Empty);
                string portNumberString = portNumberNode.Value;
                // Convert.ToInt32 throws FormatException for non-numeric text and
                // OverflowException for values beyond Int32. Neither is caught here, so they end
                // the whole run instead of producing a warning. A null value converts to 0, which
                // is then reported as a bad port.
                int portNumber = Convert.ToInt32(portNumberString);

                // get the porttype
                portTypeNode = nodeAttributeCollection.GetNamedItem(attribPortType, String.Empty);
                string portType = portTypeNode.Value;

                bool badPortNumber = false;
                bool badPortType = false;

                if ((portNumber < 1) ||
                    (portNumber > 65535))
                {
                    badPortNumber = true;
                }

                // The comparison is case-sensitive, so "tcp" counts as a bad port type.
                if ((portType != "TCP") && (portType != "UDP"))
                {
                    badPortType = true;
                }

                if ((badPortNumber) || (badPortType))
                {
                    // The id attribute is passed as the PortInfo name, so warnings identify the
                    // exception by its id.
                    ResolvePortWarnings.AddPortWarning(new PortInfo(id, portNumber, portType));
                    // remove the node from the document for later processing
                    parentNode = node.ParentNode;
                    parentNode.RemoveChild(node);

                }
            }
        }

        #endregion

        #region Helpers

        /// <summary>
        /// Expands a leading shell-folder token through PathLookups and SHGetFolderPath. For
        /// example, "%programfiles%\App\a.exe" has its token removed, leaving "\App\a.exe", which
        /// is appended to the Program Files folder path. Paths without a known token are returned
        /// unchanged.
        /// </summary>
        internal static string ResolveShellPathName(string pathName)
        {
            string result;
            int CSIDLConstant;

            CSIDLConstant = ResolvePathLookups.LookupConstant(ref pathName);
            if (CSIDLConstant != -1)
            {
                // string returned is - \\foo\\bar

                const int MAX_PATH = 1024;
                // Capacity for the folder path that SHGetFolderPath writes into the builder. The
                // remainder of the path, starting with its backslash, is then appended after the
                // folder path.
                StringBuilder memory = new StringBuilder(null, MAX_PATH);

                SHGetFolderPath(0, CSIDLConstant, 0, 0, memory);
                memory.Append(pathName);

                result = memory.ToString();
            }
            else
            {
                result = pathName;
            }
            return result;
        }

        #endregion

        #endregion

        #region Overloaded helpers - String Resource manipulation

        /// <summary>
        /// Runs the full pipeline on one configuration file and returns the resulting document. The
        /// steps are schema validation, localization for the current culture's two-letter language,
        /// then path and port checks. It then inserts the path warnings under the first
        /// ProcessExceptionList, hands the document to the port warnings, and saves a copy to the
        /// log folder. It must clear the shared warning collectors first, or results of an earlier
        /// call would be reported again.
        /// </summary>
        public static XmlDocument ValidateAndLocalize(string filePathName)
        {
            MemoryStream streamResult = new MemoryStream(2048);
            XmlDocument xmlResult = new XmlDocument();

            ResolvePathWarnings.Clear();
            ResolvePortWarnings.Clear();
            // Only the file name is used as the label. For example, "C:\cfg\fw.xml" gives
            // "fw.xml", which prefixes the warning texts.
            ResolvePathWarnings.Identifier = Path.GetFileName(filePathName);
            ResolvePortWarnings.Identifier = Path.GetFileName(filePathName);

            Lattice l = new Lattice(filePathName, streamResult);
            // 1. pre-pass - parse the doc, fully validate the schema, muss die - fail on any error
            Stream s = Base.GetResourceStreamFromName(Assembly.GetExecutingAssembly(),
                                                      "SolviTo.WFCU.WFCU.xsd");

            l.Add(new Validator(s));

            // 2. pre-pass - localize
            XForm localize =
                new XForm(Base.GetResourceStreamFromName(Assembly.GetExecutingAssembly(),
                                                         "SolviTo.WFCU.WFCULocalize.xslt"));
            // Two-letter language code of the current culture, for example "en" or "de". The
            // localizing stylesheet receives it as langTarget.
            CultureInfo cinfo = Thread.CurrentThread.CurrentCulture;
            localize.Args.AddParam(xslParamLangTarget, String.Empty, cinfo.TwoLetterISOLanguageName);

            l.Add(localize);

            // 3. verification pass - add a doc fragment to the xml doc file- call it logMsg and prepend the fragment
            // to the firewall config file - case of bad paths

            // have all the abspaths verified

            SimpleVisitor sv = new SimpleVisitor();
            // Each check is its own visitor with one XPath, added in this order: absolute process
            // paths, base-relative paths, list-relative paths, then ports. The prefix "x" is bound
            // to the configuration namespace only for these queries.
            sv.AddOperation("x", WFCUNamespaceURI, new CallbackOperation(
                                                       @"//x:ProcessException", ResolveAbsPathnameOp));
            l.Add(sv);

            sv = new SimpleVisitor();
            sv.AddOperation("x", WFCUNamespaceURI, new CallbackOperation(
                                                       @"//x:ProcessExceptionBasePath", ResolveBaseRelPathnameOp));
            l.Add(sv);

            sv = new SimpleVisitor();
            sv.AddOperation("x", WFCUNamespaceURI, new CallbackOperation(
                                                       @"//x:ProcessExceptionList/x:ProcessExceptionRelPath",
                                                   ResolveRelPathnameOp));
            l.Add(sv);

            sv = new SimpleVisitor();
            sv.AddOperation("x", WFCUNamespaceURI, new CallbackOperation(
                                                       @"//x:PortException", VerifyPorts));
            l.Add(sv);

            try
            {
                l.Run();
                // The lattice writes its final output into streamResult, which is then parsed into
                // the returned document.
                xmlResult.Load(streamResult);

                // localize the results
                string sXPath;

                XmlNamespaceManager xmlNSM = new XmlNamespaceManager(xmlResult.NameTable);
                // Builds "//w:ProcessExceptionList". The prefix is bound just below, before the
                // query runs inside GenerateMarkup.
                sXPath = String.Format("//{0}:{1}", WFCUNamespacePrefix, tagProcessExceptionList);
                xmlNSM.AddNamespace(WFCUNamespacePrefix, WFCUNamespaceURI);
                ResolvePathWarnings.GenerateMarkup(xmlResult, xmlNSM, sXPath);

                ResolvePortWarnings.GenerateMarkup(xmlResult);
            }
            catch (Exception e)
            {
                throw e;
            }
            finally
            {
                // Dispose runs whether Run succeeds or throws, so the lattice's resources are
                // released on failure too.
                l.Dispose();
            }

            // append a log of the document into the LogFile directory
            if (xmlResult != null)
            {
                string fileNameOnly = Path.GetFileName(filePathName);
                // Example: for "fw.xml" the saved name is
                // "WFCUResultfw.xmlVerifiedAndLocalizedControlFile.xml". The file lands in
                // GetLogPath and overwrites any earlier run for a file of the same name.
                string newFileName = "WFCUResult" + fileNameOnly + "VerifiedAndLocalizedControlFile.xml";
                SaveToFile(xmlResult, newFileName);
            }

            return xmlResult;
        }

        /// <summary>
        /// Renders a document as HTML in two chained transforms. The first groups the content into
        /// topics, using localized topic titles from the GeneralStrings resources. The second
        /// formats those topics with output escaping turned off so that the markup it produces
        /// passes through.
        /// </summary>
        public static void FormatWFCUasHTML(XmlDocument xmlDocumentSource, Stream streamDestination)
        {
            Lattice l = new Lattice(xmlDocumentSource, streamDestination);

            Stream sTransformToTopics = Base.GetResourceStreamFromName(Assembly.GetExecutingAssembly(),
                                                                       "SolviTo.WFCU.WFCUTopics.xslt");
            XForm tt = new XForm(sTransformToTopics);
            string sTopicProcesses;
            string sTopicPorts;
            string sTopicICMP;

            // The English title doubles as the resource id, so when no localized string exists the
            // English text is used as the title.
            sTopicProcesses = GetStringFromResourceID("Process Exceptions", "GeneralStrings"); //topicProcesses
            sTopicPorts = GetStringFromResourceID("Port Exceptions", "GeneralStrings"); //topicPorts
            sTopicICMP = GetStringFromResourceID("ICMP Commands", "GeneralStrings"); //topicICMPCommands

            tt.Args.AddParam("topicProcesses", String.Empty, sTopicProcesses);
            tt.Args.AddParam("topicPorts", String.Empty, sTopicPorts);
            tt.Args.AddParam("topicICMPCommands", String.Empty, sTopicICMP);
            l.Add(tt);

            Stream sTransformToHTML = Base.GetResourceStreamFromName(Assembly.GetExecutingAssembly(),
                                                                     "SolviTo.WFCU.WFCUFormat.xslt");
            XForm tf = new XForm(sTransformToHTML);
            tf.EscapeOutput = false;
            l.Add(tf);

            l.Run();
        }

        /// <summary>
        /// Looks up sId in the "SolviTo.&lt;assembly name&gt;.&lt;sResourceName&gt;" resources
        /// for the current culture, falling back to sId itself. The text is always passed through
        /// string.Format, so a stray brace, or a placeholder with no matching argument, throws
        /// FormatException.
        /// </summary>
        public static string GetStringFromResourceID(string sId, string sResourceName, params object[] args)
        {
            string result = null;

            // The resource base name is built from this assembly's simple name, so the resource
            // files must be embedded under a matching name.
            AssemblyName assemblyName = Assembly.GetExecutingAssembly().GetName(true);
            string assemblyNameString = assemblyName.Name;
            string resourceLocator = @"SolviTo." + assemblyNameString + @"." + sResourceName;

            ResourceManager resManager =
                new ResourceManager(resourceLocator, Assembly.GetExecutingAssembly());

            CultureInfo cinfo = Thread.CurrentThread.CurrentCulture;
            result = resManager.GetString(sId, cinfo);

            if (result == null)
            {
                result = sId;
            }
            result = string.Format(result, args);


            return result;
        }

        /// <summary>
        /// Full path of the log file. It is the log folder followed by the LOG_NAME resource
        /// string, or the literal text LOG_NAME when that resource is missing.
        /// </summary>
        public static string GetLogPathAndName()
        {
            string logPath = GetLogPath();
            string logFile = GetStringFromResourceID("LOG_NAME", "GeneralStrings");
            string result = logPath + logFile;

            return result;
        }

        /// <summary>
        /// The returned folder always ends with a backslash, so callers append a file name
        /// directly, as SaveToFile and GetLogPathAndName do.
        /// </summary>
        public static string GetLogPath()
        {
            //construct a path that is ..\Common Application Data\WFCU\
            string appData = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
            string logPath = @"\WFCU\";
            string result = appData + logPath;

            return result;
        }

        /// <summary>
        /// Example: "ProcessException" becomes "//w:ProcessException". The query only works with a
        /// namespace manager that binds "w" to the configuration namespace.
        /// </summary>
        public static string PrependNamespacePrefix(string sKey)
        {
            string tmp = "//" + WFCUNamespacePrefix + ":" + sKey;
            return tmp;
        }

        /// <summary>
        /// Renders a document as text with a single embedded stylesheet, writing the result into
        /// the given stream.
        /// </summary>
        public static void FormatWFCUasText(XmlDocument xmlDocumentSource, Stream streamDestination)
        {
            Lattice l = new Lattice(xmlDocumentSource, streamDestination);
            Stream s = Base.GetResourceStreamFromName(Assembly.GetExecutingAssembly(),
                                                      "SolviTo.WFCU.WFCUText.xslt");
            XForm t = new XForm(s);
            l.Add(t);

            l.Run();
        }

        /// <summary>
        /// Writes an indented copy of the document into the log folder, creating the folder first
        /// if needed. Passing a null encoding to XmlTextWriter makes it write UTF-8, and an
        /// existing file of the same name is overwritten.
        /// </summary>
        public static void SaveToFile(XmlDocument doc, string sName)
        {
            string path = GetLogPath();
            string fqdn = path + sName;

            // Create directory
            if (!Directory.Exists(path))
            {
                Directory.CreateDirectory(path);
            }

            XmlTextWriter tw = new XmlTextWriter(fqdn, null);
            tw.Formatting = Formatting.Indented;

            doc.Save(tw);
            tw.Close();
        }

        #endregion

        #region Overloaded helpers - Ops Logging

        /// <summary>
        /// Extracts the message text of each event and builds the error-list markup from those
        /// texts. Every item in events must be an Event, or the foreach cast throws
        /// InvalidCastException.
        /// </summary>
        public static XmlDocument CreateMarkupFromErrors(string title, ArrayList events)
        {
            ArrayList arrlist = new ArrayList();

            foreach (Event e in events)
            {
                arrlist.Add(e.sEventMsg);
            }

            return (CreateMarkupFromStrings(title, arrlist));
        }

        /// <summary>
        /// Builds an ErrorList root with a Title child and one Error element holding one Message
        /// for each line, all in the error namespace. An empty list yields a document with only the
        /// Title. Every item in lines must be a string.
        /// </summary>
        public static XmlDocument CreateMarkupFromStrings(string title, ArrayList lines)
        {
            XmlDocument xmlDoc = new XmlDocument();

            xmlDoc.AppendChild(xmlDoc.CreateProcessingInstruction("xml", "version='1.0'"));

            XmlElement xmlErrorHead = xmlDoc.CreateElement(xmlErrorList, xmlErrorNamespace);
            xmlDoc.AppendChild(xmlErrorHead);

            // Declares the "e" prefix on the root so that the prefixed Error and Message elements
            // created below serialize under it.
            XmlAttribute attribute = xmlDoc.CreateAttribute("xmlns:e");
            attribute.Value = xmlErrorNamespace;
            xmlErrorHead.SetAttributeNode(attribute);

            XmlElement xmlTitle = xmlDoc.CreateElement(xmlErrorTitle, xmlErrorNamespace);
            xmlTitle.InnerText = title;
            xmlErrorHead.AppendChild(xmlTitle);

            foreach (string st in lines)
            {
                XmlElement xmlErrorElement = xmlDoc.CreateElement(xmlErrorPrefix + ":" + xmlErrorTag, xmlErrorNamespace);
                xmlErrorHead.AppendChild(xmlErrorElement);

                XmlElement xmlMessage = xmlDoc.CreateElement(xmlErrorPrefix + ":" + xmlErrorMessage, xmlErrorNamespace);
                xmlMessage.InnerText = st;
                xmlErrorElement.AppendChild(xmlMessage);
            }

            return xmlDoc;
        }

        /// <summary>
        /// Renders an error-list document such as those built above to HTML. It uses one
        /// stylesheet, with output escaping turned off so the stylesheet's markup passes through.
        /// </summary>
        public static void FormatErrorsAsHTML(XmlDocument xmlErrors, Stream streamDestination)
        {
            Lattice l = new Lattice(xmlErrors, streamDestination);


            string xslt = "SolviTo.WFCU.ErrorTable.xslt";

            XForm t =
                new XForm(Base.GetResourceStreamFromName(Assembly.GetExecutingAssembly(),
                                                         xslt));
            t.EscapeOutput = false;
            l.Add(t);
            l.Run();
        }

        #endregion

        #region Overloaded helpers - COM Setting manipulation

        /// <summary>
        /// Adds an access entry for the anonymous SID to the machine-wide DCOM access and launch
        /// restrictions under HKLM\SOFTWARE\Microsoft\Ole. The key is opened for writing. Each
        /// restriction is read, updated through Helpers.UpdateSDWithAccessACE and written back. Any
        /// failure is rethrown as an Exception whose message names the step, with the original as
        /// inner exception. If the access step fails, the launch step is not attempted.
        /// </summary>
        public static void ApplyDCOMLimits()
        {
            //Base is HKLM
            RegistryKey localMachine = Registry.LocalMachine;
            RegistryKey oleKey = localMachine.OpenSubKey(@"SOFTWARE\Microsoft\Ole", true);
            byte[] anonymousSid;

            try
            {
                anonymousSid = Helpers.LookupAnonymousSid();
                // Rights mask passed to UpdateSDWithAccessACE for the access restriction. The
                // launch step below uses its own mask.
                uint codes = 7u;

                // The registry value is cast to a byte array. When the value is absent, sd is null
                // and one of the two branches below is taken.
                byte[] sd = (byte[]) oleKey.GetValue("MachineAccessRestriction");
                if (sd != null)
                {
                    byte[] SD = Helpers.UpdateSDWithAccessACE(sd, anonymousSid, codes);
                    oleKey.SetValue("MachineAccessRestriction", SD);
                }
                else
                {
                    OperatingSystem osInfo = Environment.OSVersion;
                    int major = osInfo.Version.Major;
                    int minor = osInfo.Version.Minor;

                    // With no existing access restriction, OS version 5.2 on a 64-bit OS gets a
                    // fixed descriptor written as is. Every other system passes the missing value
                    // to UpdateSDWithAccessACE.
                    if ((major == 5) && (minor == 2) && Wow64RedirectionHelper.Is64BitOS())
                    {
                        byte[] hardcodedSD =
                            new byte[]
                                {
                                    1, 0, 4, 128, 92, 0, 0, 0, 108, 0, 0, 0, 0, 0, 0, 0, 20, 0, 0, 0, 2, 0,
                                    72, 0, 3, 0, 0, 0, 0, 0, 20, 0, 7, 0, 0, 0, 1, 1, 0, 0, 0, 0, 0, 5,
                                    7, 0, 0, 0, 0, 0, 24, 0, 7, 0, 0, 0, 1, 2, 0, 0, 0, 0, 0, 5, 32, 0,
                                    0, 0, 50, 2, 0, 0, 0, 0, 20, 0, 7, 0, 0, 0, 1, 1, 0, 0, 0, 0, 0,
                                    1, 0, 0, 0, 0, 1, 2, 0, 0, 0, 0, 0, 5, 32, 0, 0, 0, 32, 2, 0, 0, 1, 2, 0,
                                    0, 0, 0, 0, 5, 32, 0, 0, 0, 32, 2, 0, 0
                                };
                        oleKey.SetValue("MachineAccessRestriction", hardcodedSD);
                    }
                    else
                    {
                        byte[] SD = Helpers.UpdateSDWithAccessACE(sd, anonymousSid, codes);
                        oleKey.SetValue("MachineAccessRestriction", SD);
                    }
                }
            }
            catch (Exception hryr)
            {
                // The original exception is kept as the inner exception, so the registry or
                // security error is still available to callers.
                Exception f9 = new Exception("DCOM Access Limits cannot be set", hryr);

                throw f9;
            }

            // Get the "MachineLaunchRestriction" from KEY_LOCAL_MACHINE\SOFTWARE\MICROSOFT\OLE
            // and update it with the launch and activation rights
            try
            {
                uint DCOMAccessRightsForLaunch = 27u;

                // Unlike the access step, there is no special case for a missing launch value.
                // Whatever GetValue returns is passed to the update helper.
                byte[] sd = (byte[]) oleKey.GetValue("MachineLaunchRestriction");

                byte[] SD = Helpers.UpdateSDWithAccessACE(sd, anonymousSid, DCOMAccessRightsForLaunch);
                oleKey.SetValue("MachineLaunchRestriction", SD);
            }
            catch (Exception exc)
            {
                Exception e = new Exception("DCOM Launch Limits cannot be set", exc);
                throw e;
            }
        }

        #endregion

        /// <summary>
        /// Shared, static instances used by the path and port callbacks and by ValidateAndLocalize.
        /// They are created once by the static field initializers and cleared at the start of each
        /// validation.
        /// </summary>
        internal static PathLookups ResolvePathLookups = new PathLookups();
        internal static PathResolutionWarnings ResolvePathWarnings = new PathResolutionWarnings();
        internal static PortWarnings ResolvePortWarnings = new PortWarnings();

    }

    /// <summary>
    /// Maps the first segment of a path to a shell-folder constant. The segment may be a schema
    /// name such as "CSIDL_SYSTEM" or a token such as "%system%".
    /// </summary>
    internal class PathLookups
    {
        #region Subclasses

        /// <summary>
        /// One table row: the schema name, the equivalent %token% and the shell-folder constant
        /// that both of them stand for.
        /// </summary>
        public struct PathReplacement
        {
            internal string stringCSIDL; // from the schema
            internal string stringReplace; //from constructed file
            internal int CSIDLConstant; //from shell.h

            public PathReplacement(string csidl, string replace, int value)
            {
                stringCSIDL = csidl;
                stringReplace = replace;
                CSIDLConstant = value;
            }
        };

        #endregion

        #region Helper methods

        /// <summary>
        /// The replacements array is filled by its field initializer before this constructor body
        /// runs. Both lookup tables are built from it, and Hashtable.Add throws if two rows share a
        /// name or a token.
        /// </summary>
        public PathLookups()
        {
            lookupCSIDL = new Hashtable();
            lookupWFCU = new Hashtable();

            //initialize the table the strings
            for (int i = 0; i < replacements.Length; i++)
            {
                lookupCSIDL.Add(replacements[i].stringCSIDL, replacements[i]);
                lookupWFCU.Add(replacements[i].stringReplace, replacements[i]);
            }
        }

        /// <summary>
        /// Returns the shell-folder constant for the text before the first backslash, or -1. On a
        /// match, the path is cut down to the remainder, starting at that backslash. For example,
        /// "CSIDL_WINDOWS\notepad.exe" returns the CSIDL_WINDOWS constant and leaves
        /// "\notepad.exe", while a bare "%system%" leaves an empty string. Matching is exact and
        /// case-sensitive.
        /// </summary>
        public int LookupConstant(ref string path)
        {
            int result = -1;

            string matchString = String.Empty;

            // do the lookup on all of the replacement strings in the list
            // rev 3.2.6.0 - look at a backslash as a delimiter for the replacement
            int firstBackSlashIndex;

            firstBackSlashIndex = path.IndexOf('\\');
            if (firstBackSlashIndex != -1)
            {
                matchString = path.Substring(0, firstBackSlashIndex);
            }
            else
            {
                matchString = path;
            }

            // check the hashes first
            if (lookupCSIDL.Contains(matchString))
            {
                // Schema names are checked before tokens. A segment can match only one of the two
                // tables anyway, since the names and tokens differ.
                result = ((PathReplacement) lookupCSIDL[matchString]).CSIDLConstant;
            }
            else if (lookupWFCU.Contains(matchString))
            {
                result = ((PathReplacement) lookupWFCU[matchString]).CSIDLConstant;
            }

            // returned a valid result - edit the string
            if (result != -1)
            {
                // store a new string in place of the lookup
                // first remove the lookup string and then watch what's left
                if (firstBackSlashIndex > -1)
                {
                    // trim up to the first backslash - keep the separator
                    path = path.Remove(0, firstBackSlashIndex);
                }
                else
                {
                    // there isn't one, so we don't want any path
                    path = String.Empty;
                }
            }

            return result;
        }

        #endregion

        /// <summary>
        /// Keyed by the schema name and by the %token% respectively. Each entry holds the full
        /// PathReplacement row.
        /// </summary>
        private Hashtable lookupCSIDL;
        private Hashtable lookupWFCU;

        /// <summary>
        /// The six folder names and tokens that path expansion recognizes. Any other first segment
        /// is left as literal path text.
        /// </summary>
        private PathReplacement[] replacements = new PathReplacement[]
                                                              {
                                                                  new PathReplacement("CSIDL_ADMINTOOLS",
                                                                                      "%admintools%", 0x0030),
                                                                  new PathReplacement("CSIDL_COMMON_ADMINTOOLS",
                                                                                      "%commonadmintools%", 0x002f),
                                                                  new PathReplacement("CSIDL_PROGRAM_FILES",
                                                                                      "%programfiles%", 0x0026),
                                                                  new PathReplacement("CSIDL_PROGRAM_FILES_COMMON",
                                                                                      "%programfilescommon%", 0x002b),
                                                                  new PathReplacement("CSIDL_SYSTEM", "%system%",
                                                                                      0x0025),
                                                                  new PathReplacement("CSIDL_WINDOWS", "%windows%",
                                                                                      0x0024)
                                                              };
    };

    /// <summary>
    /// Thrown by ResolvePathName when a registry-based path gives no value. Its message is the HKLM
    /// key text, which the callbacks catch and store as a registry warning.
    /// </summary>
    internal class RegKeyWarningException : ApplicationException
    {
        public RegKeyWarningException(string message) : base(message)
        {
        }
    }

    /// <summary>
    /// Collects unresolved file paths and registry keys during one validation run. It then reports
    /// them both as a warning event and as question-and-answer markup in the result document.
    /// </summary>
    internal class PathResolutionWarnings
    {
        public string Identifier
        {
            get { return _identifier; }
            set { _identifier = value; }
        }

        public PathResolutionWarnings()
        {
            _badPaths = new ArrayList();
            _badRegKeys = new ArrayList();
        }

        /// <summary>
        /// True when at least one path or registry key was recorded. GenerateMarkup does nothing
        /// otherwise.
        /// </summary>
        public bool HaveWarnings()
        {
            return ((_badPaths.Count != 0) || (_badRegKeys.Count != 0));
        }

        public void AddPath(string msg)
        {
            _badPaths.Add(msg);
        }

        public void AddRegKey(string msg)
        {
            _badRegKeys.Add(msg);
        }

        public void Clear()
        {
            _badPaths.Clear();
            _badRegKeys.Clear();
        }

        /// <summary>
        /// Builds two parallel outputs. The first is a plain log line: the identifier, the
        /// localized warning, then each subhead followed by its entries. The second is an HTML
        /// fragment with the same content as nested lists. The log line is always recorded as a
        /// warning event. The fragment is added only if the XPath finds an insertion node, as an
        /// Answer inside a Question that is prepended as that node's first child.
        /// </summary>
        public void GenerateMarkup(XmlDocument doc, XmlNamespaceManager xmlNSM, string xpathInsertionNode)
        {
            if (HaveWarnings())
            {
                XmlNode insertionNode;
                XmlNode qnode;
                XmlNode anode;
                StringBuilder logOutput = new StringBuilder();

                XmlDocumentFragment df;

                StringBuilder markupString = new StringBuilder();
                logOutput.AppendFormat("{0}: ", Identifier);
                // Example: with Identifier "fw.xml" the fragment starts with "<p>fw.xml: </p>".
                // The log line keeps the same "fw.xml: " prefix unescaped.
                markupString.AppendFormat("<p>{0}</p>", System.Security.SecurityElement.Escape(logOutput.ToString()));

                // get the short warning message
                string mainMessage = WFCUHelpers.GetStringFromResourceID("PATH_RESOLUTION_WARNING",
                                                                         "GeneralStrings");
                logOutput.AppendFormat(mainMessage);
                // Resource strings such as this one and the subheads are inserted into the
                // fragment without escaping. They must therefore be well-formed XML text, or the
                // InnerXml assignment below throws XmlException.
                markupString.AppendFormat("<p>{0}</p>", mainMessage);

                if (_badPaths.Count > 0)
                {
                    // get the bad paths subhead
                    string badPaths = WFCUHelpers.GetStringFromResourceID("PATH_RESOLUTION_EXES", "GeneralStrings");
                    logOutput.AppendFormat(" {0}", badPaths);
                    markupString.AppendFormat("<ul type = \"disk\">{0}", badPaths);
                    // start the file list
                    markupString.AppendFormat("<ul type = \"disk\">");
                    // Example: one bad path "C:\a.exe" adds " C:\a.exe" to the log line and
                    // "<li>C:\a.exe</li>" to the fragment inside the paths sublist.
                    foreach (string message in _badPaths)
                    {
                        logOutput.AppendFormat(" {0}", message);
                        markupString.AppendFormat("<li>{0}</li>", System.Security.SecurityElement.Escape(message));
                    }
                    markupString.AppendFormat("</ul>");
                    markupString.AppendFormat("</ul>");
                }

                if (_badRegKeys.Count > 0)
                {
                    // get the bad keys subhead
                    string badRegKeys = WFCUHelpers.GetStringFromResourceID("PATH_RESOLUTION_REGKEYS",
                                                                            "GeneralStrings");
                    logOutput.AppendFormat(" {0}", badRegKeys);
                    markupString.AppendFormat("<ul type = \"disk\">{0}", badRegKeys);
                    // start the list
                    markupString.AppendFormat("<ul type = \"disk\">");
                    foreach (string message in _badRegKeys)
                    {
                        logOutput.AppendFormat(" {0}", message);
                        markupString.AppendFormat("<li>{0}</li>", System.Security.SecurityElement.Escape(message));
                    }
                    markupString.AppendFormat("</ul>");
                    markupString.AppendFormat("</ul>");
                }

                EventMgr.GlobalInstance.RecordEvent(logOutput.ToString(), WFCUEventType.WARNING);

                // add the log to the saved document in the LogFile directory
                insertionNode = doc.SelectSingleNode(xpathInsertionNode, xmlNSM);
                if (insertionNode != null)
                {
                    qnode = doc.CreateElement(WFCUHelpers.FAQNamespacePrefix, WFCUHelpers.tagQuestion,
                                              WFCUHelpers.FAQNamespaceURI);

                    // Example: Identifier "fw.xml" gives the question text "fw.xml: Questionable
                    // Input". The answer element is then added as a child of this question.
                    qnode.InnerText = String.Format("{0}: Questionable Input", Identifier);
                    insertionNode.PrependChild(qnode);

                    df = doc.CreateDocumentFragment();
                    // Paths and key names are escaped before they are added to this markup.
                    df.InnerXml = markupString.ToString();

                    anode = doc.CreateElement(WFCUHelpers.FAQNamespacePrefix, WFCUHelpers.tagAnswer,
                                              WFCUHelpers.FAQNamespaceURI);

                    anode.AppendChild(df);
                    qnode.AppendChild(anode);
                }
            }
        }

        private ArrayList _badPaths;
        private ArrayList _badRegKeys;
        private string _identifier; //store the pathname of the operation
    }

    /// <summary>
    /// Data for one rejected port exception. PortName holds the element's id attribute, as passed
    /// by VerifyPorts.
    /// </summary>
    internal class PortInfo
    {
        public int PortNumber;
        public string PortName = "";
        public string PortType = "";

        public PortInfo(string portname, int portnumber, string porttype)
        {
            PortName = portname;
            PortNumber = portnumber;
            PortType = porttype;
        }
    }
}
