/*
 * Saves and loads a transport file: an XML document whose root element is "fta" and which holds a
 * host ID list followed by a rehost list. Write opens the path given to the constructor, and
 * WriteToStream asks each list to write its own XML inside the root. Read parses the file and
 * swaps in lists built by each type's CreateFromXml. The two lists are the object's shared state,
 * so a Read replaces what callers set earlier. Write and Read turn file-system, security and (for
 * Read) XML failures into TransportFileException, keeping the original as the inner exception.
 */
using System;
using System.IO;
using System.Reflection;
using System.Text;
using System.Xml;

namespace TorvaZa.SolviTo.FTACore
{
	/// <summary>
	/// A representation of a FTG transport file.
	/// </summary>
	public class TransportFile
	{
		/// <summary>
		/// Starts as an empty list so that writing or clearing a freshly built object does not hit
		/// a null field.
		/// </summary>
		private HostIDList hostIDList = new HostIDList();

        public HostIDList HostIDList
        {
            get { return hostIDList; }
            // A null value is replaced by an empty list, so anything stored through this setter
            // can be used by WriteXml and Clear without a null check.
            set
            {
                if (value == null)
                    hostIDList = new HostIDList();
                else
                    hostIDList = value;
            }
        }

		/// 
		/// We pull the Rehost program apart and allow the caller to query the
		/// information we found.
		/// 
		private RehostList rehostList = new RehostList();

        public RehostList RehostList
        {
            get { return rehostList; }
            // Same null-to-empty rule as HostIDList.
            set
            {
                if (value == null)
                    rehostList = new RehostList();
                else
                    rehostList = value;
            }
        }

		public TransportFile(string fileSpec)
		{			
			// The calling assembly is handed to Model.VerifyCaller before the path is stored; if
			// that call throws, no object is built.
			Model.VerifyCaller( Assembly.GetCallingAssembly() );
			this.fileSpec = fileSpec;
		}
        private string fileSpec;

        internal void WriteToStream(StreamWriter output)
        {
            // Two-space indentation and an XML declaration; the declaration's encoding comes from
            // the StreamWriter passed in.
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.IndentChars = "  ";
            settings.Indent = true;
            settings.OmitXmlDeclaration = false;

            // Disposing the XmlWriter leaves the StreamWriter open, since CloseOutput is left
            // false; Write closes it through its own using blocks.
            using (XmlWriter writer = XmlWriter.Create(output, settings))
            {
                writer.WriteStartDocument();
                writer.WriteStartElement("fta");

                // This sets the order of children under the root; Read matches children by name,
                // so it does not rely on this order.
                hostIDList.WriteXml(writer);
                rehostList.WriteXml(writer);

                writer.WriteEndElement();
                writer.WriteEndDocument();
                writer.Flush();
            }
        }

		public void Write()
		{
			try
			{
				// FileMode.Create truncates an existing file or makes a new one, and
				// FileShare.None keeps others from opening it until the write ends.
				using (FileStream fs = new FileStream( fileSpec, FileMode.Create, FileAccess.Write, FileShare.None))
				{
					using (StreamWriter output = new StreamWriter(fs, Encoding.UTF8))
					{
                        WriteToStream(output);
					}
				}
			}
			catch(PathTooLongException pathTooLongEx)
			{
				// PathTooLong, DirectoryNotFound and FileNotFound all derive from IOException, so
				// their handlers must come before the IOException one or they would never run.
				throw new TransportFileException(CoreStrings.TransportFileExPathTooLong, pathTooLongEx);
			}
			catch(DirectoryNotFoundException dirNotFoundEx)
			{
				throw new TransportFileException(CoreStrings.TransportFileExDirNotFound, dirNotFoundEx);
			}
			catch(FileNotFoundException fileNotFoundEx)
			{
				throw new TransportFileException(CoreStrings.TransportFileExFileNotFound, fileNotFoundEx);
			}
			catch(IOException ioEx)
			{
				throw new TransportFileException(CoreStrings.TransportFileExIOError, ioEx);
			}
			catch(UnauthorizedAccessException unAuthAccessEx)
			{
				throw new TransportFileException(CoreStrings.TransportFileExUnauthorized, unAuthAccessEx);
			}
			catch(NotSupportedException notSupportedEx)
			{
                throw new TransportFileException(CoreStrings.TransportFileExNotSupported, notSupportedEx);
			}
			catch(ArgumentException argumentEx)
			{
				// ArgumentException, such as for an empty path, shares the not-supported message.
				throw new TransportFileException(CoreStrings.TransportFileExNotSupported, argumentEx);
			}
			catch(System.Security.SecurityException securityEx)
			{
				throw new TransportFileException(CoreStrings.TransportFileExSecurity, securityEx);
			}
		}
        private void Clear()
        {
            this.hostIDList.Clear();
            this.rehostList.Clear();
        }

		public void Read()
		{
			try
			{
                // A missing file is not an error: both lists are emptied and the object looks like
                // a new one.
                if (!File.Exists(fileSpec))
                {
                    Clear();
                    return;
                }

                XmlDocument doc = new XmlDocument();
                // With no resolver, external DTDs and entities are not fetched while loading.
                doc.XmlResolver = null;
                doc.Load(fileSpec);
                XmlElement rootElement = doc.DocumentElement;
                // A root other than "fta" returns without touching either list, so whatever was
                // loaded or set before stays.
                if (rootElement.Name != "fta")
                    return;

                foreach (XmlNode childNode in rootElement.ChildNodes)
                {
                    // Whitespace, comments and text between elements are skipped.
                    if (childNode.NodeType != XmlNodeType.Element)
                        continue;

                    XmlElement element = childNode as XmlElement;
                    if (element == null)
                        continue;

                    string name = element.Name;
                    switch (name)
                    {
                        case "hostidlist":
                            // Each matching element replaces the list outright; with two
                            // hostidlist elements the second wins, and a file lacking rehostlist
                            // leaves the previous rehostList in place.
                            hostIDList = HostIDList.CreateFromXml(element);
                            break;

                        case "rehostlist":
                            rehostList = RehostList.CreateFromXml(element);
                            break;
                    }
                }
			}
            catch(XmlException e)
            {
                // Malformed XML, including an empty file, is reported with the bad-format message.
                throw new TransportFileException( CoreStrings.TransportFileExBadFormat, e);
            }
			catch(PathTooLongException pathTooLongEx)
			{
				throw new TransportFileException(CoreStrings.TransportFileExPathTooLong, pathTooLongEx);
			}
			catch(DirectoryNotFoundException dirNotFoundEx)
			{
				throw new TransportFileException(CoreStrings.TransportFileExDirNotFound, dirNotFoundEx);
			}
			catch(FileNotFoundException fileNotFoundEx)
			{
				throw new TransportFileException(CoreStrings.TransportFileExFileNotFound, fileNotFoundEx);
			}
			catch(IOException ioEx)
			{
				throw new TransportFileException(CoreStrings.TransportFileExIOError, ioEx);
			}
			catch(UnauthorizedAccessException unAuthAccessEx)
			{
				throw new TransportFileException(CoreStrings.TransportFileExUnauthorized, unAuthAccessEx);
			}
			catch(NotSupportedException notSupportedEx)
			{
				throw new TransportFileException(CoreStrings.TransportFileExNotSupported, notSupportedEx);
			}
			catch(ArgumentException argumentEx)
			{
				throw new TransportFileException(CoreStrings.TransportFileExNotSupported, argumentEx);
			}
			catch(System.Security.SecurityException securityEx)
			{
				throw new TransportFileException(CoreStrings.TransportFileExSecurity, securityEx);
			}
		}
	}

	/// <summary>
	/// Custom exception, used to mask technical details in our more mundane
	/// exceptions.
	/// </summary>
	public class TransportFileException : Exception
	{
		/// <summary>
		/// Carries a message from CoreStrings and keeps the underlying exception as InnerException
		/// for diagnosis.
		/// </summary>
		public TransportFileException(string message, Exception innerException)
			: base (message, innerException) {}
	}
}
