/*
 * Wraps a zip-format stream or file as a container of named embedded sections. Each section is
 * described by header properties kept in an in-memory sorted list keyed by section ID, and that
 * list is saved as an XML entry named Header.xml inside the zip. Loading goes through
 * SetContainerStream, which closes any earlier state, builds a fresh zip wrapper, checks the
 * stream's leading signature and, for a non-empty stream, parses the header to fill the section
 * list. Each write method changes zip entries between BeginUpdate and CommitUpdate, rewrites the
 * header from the list in the same batch, then re-checks the signature so IsZipStream matches the
 * committed data. Close releases the wrapper and stream and empties the list, and Dispose and the
 * finalizer both go through it.
 */
using System;
using System.Text;
using System.IO;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Xml;
using System.Collections.Generic;
using ELDENIA.DataStore.Compression.Zip;
using ELDENIA.DataStore.Compression.Core;
using ELDENIA.DataStore.Compression.Zip.Compression;
using ELDENIA.DataStore.Compression.Zip.Compression.Streams;

namespace ELDENIA.DataStore
{
    /// <summary>
    /// The load and update methods dereference m_zipFile, so a container built with the
    /// parameterless constructor needs CreateFile, LoadFile or SetContainerStream before any zip
    /// work.
    /// </summary>
    [ComVisible(false)]
    public class Container : IDisposable
    {
        /// <summary>
        /// Write access follows the stream's own CanWrite, so a container over a non-writable
        /// stream reports IsReadOnly as true.
        /// </summary>
        public Container(Stream dataStream)
            : this()
        {
            SetContainerStream(dataStream, dataStream.CanWrite);
        }

        /// <summary>
        /// Opening goes through LoadFile, so a failed read-write open quietly falls back to
        /// read-only.
        /// </summary>
        public Container(FileInfo file, bool writeAccess)
            : this()
        {
            LoadFile(file, writeAccess);
        }

        /// <summary>
        /// Prepares only the empty section list and cleared flags; no stream or zip wrapper exists
        /// until a load method runs.
        /// </summary>
        public Container()
        {
            m_documents = new SortedList<string, EmbeddedSection>();
            m_isZipStream = m_isLoaded = m_writeAccess = false;
        }

        /// <summary>
        /// The finalizer routes through Dispose to Close, so an unclosed container still releases
        /// its wrapper and stream when it is collected.
        /// </summary>
        ~Container() { Dispose(); }

        /// <summary>
        /// Close the container and cleanup resources.
        /// </summary>
        public void Dispose() { Close(); GC.SuppressFinalize(this); }

        /// <summary>
        /// Subscriptions are forwarded to the current zip wrapper's UpdateProgress event. Handlers
        /// added before a load are dropped, and since every SetContainerStream builds a new
        /// wrapper, handlers must be added again after each load.
        /// </summary>
        public event ProgressHandler SaveProgress
        {
            add { if (m_zipFile != null)  { m_zipFile.UpdateProgress += value; } }
            remove { if (m_zipFile != null)  { m_zipFile.UpdateProgress -= value; } }
        }

        private const int SIGLEN = 4;
        /// <summary>
        /// Name of the zip entry that WriteContainerHeader writes and ReadContainerHeader reads.
        /// </summary>
        private const string _headerXml = "Header.xml";
        /// <summary>
        /// m_isZipStream is set only by ValidateContainer; m_isLoaded is set at the end of
        /// SetContainerStream and cleared by Close.
        /// </summary>
        private bool m_writeAccess, m_isLoaded, m_isZipStream;
        private ZipFile m_zipFile;
        /// <summary>
        /// SortedList keeps sections in ID order, which is the order GetMainSection scans them and
        /// WriteDocumentsHeader writes them.
        /// </summary>
        private SortedList<string, EmbeddedSection> m_documents;
        /// <summary>
        /// The wrapper is told not to own this stream, so Close closes it explicitly.
        /// </summary>
        protected Stream m_Stream;
        /// <summary>
        /// Set only by CreateFile and LoadFile; when present, IsReadOnly also consults its
        /// attributes.
        /// </summary>
        protected FileInfo m_file;

        public bool IsZipStream { get { return m_isZipStream; } }
        
        public bool IsLoaded { get { return m_isLoaded; } }

        public bool IsReadOnly
        {
            get
            {
                // Refresh re-reads the attributes from disk so a read-only flag changed after
                // loading is seen; the result is true if the file is marked read-only or the
                // container lacks write access.
                if (m_file != null)
                {
                    m_file.Refresh();
                    return ((m_file.Attributes & FileAttributes.ReadOnly) == FileAttributes.ReadOnly) || !m_writeAccess;
                }
                else
                    return !m_writeAccess;
            }
        }

        #region General container methods
        
        /// <summary>
        /// Creates an empty file and attempts to load it immediately.
        /// </summary>
        /// <param name="filePath"></param>
        public void CreateFile(string filePath) { CreateFile(new FileInfo(filePath)); }

        /// <summary>
        /// Creates an empty file and attempts to load it immediately.
        /// </summary>
        /// <param name="file"></param>
        public void CreateFile(FileInfo file)
        {
            // FileMode.Create truncates an existing file to zero length, so SetContainerStream
            // skips validation and header reading and the container starts with no sections.
            m_file = file;
            SetContainerStream(new FileStream(m_file.FullName, FileMode.Create, FileAccess.ReadWrite, FileShare.Read), true);
        }
 
        /// <summary>
        /// Loads a file for use with the metadata container.
        /// </summary>
        /// <param name="filePath"></param>
        public void LoadFile(string filePath, bool writeAccess) { LoadFile(new FileInfo(filePath), writeAccess); }

        /// <summary>
        /// Loads a file for use with the metadata container.
        /// </summary>
        /// <param name="file"></param>
        public void LoadFile(FileInfo file, bool writeAccess)
        {
            // m_file is assigned before opening so IsReadOnly refers to this file even when the
            // read-only fallback is taken.
            m_file = file;
            if (writeAccess)
            {
                // OpenOrCreate creates a missing file; if the read-write open throws for any
                // reason, the catch clears writeAccess and execution falls through to the
                // read-only open below.
                try
                {
                    SetContainerStream(new FileStream(m_file.FullName, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.Read), writeAccess);
                    return;
                }
                catch { writeAccess = false; } // Drop back to read-only mode...
            }
            // FileMode.Open makes a missing file throw here, and FileShare.ReadWrite lets another
            // process keep the file open for writing.
            SetContainerStream(new FileStream(m_file.FullName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), writeAccess);
        }

        /// <summary>
        /// Sets the file used by the container to store its data. 
        /// If the provided file differs from the current, the current is copied to the new location.
        /// </summary>
        public void SetContainerFile(FileInfo value)
        {
            if (value == null) 
                throw new Exception("File property cannot be null!"); 
            
            // The comparison ignores case: for example C:\Data\a.zip and c:\data\A.ZIP count as
            // the same file, and nothing happens.
            if (string.Compare(value.FullName, m_file.FullName, true) != 0)
            {
                // Close comes first so the current stream is released before the file is copied;
                // CopyTo overwrites an existing target.
                Close();
                m_file.CopyTo(value.FullName, true);
                // Replaces all attributes with Archive alone, clearing any read-only flag copied
                // from the source so the read-write LoadFile that follows can open it.
                value.Attributes = FileAttributes.Archive; 
                LoadFile(value, true);
            }
        }

        #endregion

        #region Core container methods

        /// <summary>
        /// Flushes all resources held by the container and releases the stream it manages
        /// </summary>
        public void Close()
        {
            // The guard makes repeated calls, such as Dispose followed by the finalizer, harmless
            // no-ops.
            if (IsLoaded || m_zipFile != null || m_Stream != null)
            {
                if (m_zipFile != null) 
                { 
                    // Because IsStreamOwner is false, closing the wrapper leaves the stream open
                    // for the explicit close below.
                    m_zipFile.Close(); 
                    m_zipFile = null; 
                }
                if (m_Stream != null) 
                { 
                    m_Stream.Close(); 
                    m_Stream = null; 
                }
                // Emptying the list means the next load holds only the sections its own header
                // describes.
                m_documents.Clear(); 
                m_isLoaded = false;
            }
        }

        /// <summary>
        /// Every load path ends here. Close drops the old wrapper so InitContainer builds a new one
        /// over this stream, and m_isZipStream is reset so ValidateContainer actually re-checks. An
        /// empty stream (Length 0) skips validation and header parsing, leaving IsZipStream false
        /// and no sections, yet the container is still marked loaded.
        /// </summary>
        public void SetContainerStream(Stream dataStream, bool writeAccess)
        {
            Close(); 
            m_writeAccess = writeAccess; 
            m_Stream = dataStream; 
            m_isZipStream = false; 
            InitContainer();
            if (m_Stream.Length > 0)
            {
                ValidateContainer();
                ReadContainerHeader();
            }
            m_isLoaded = true;         
        }

        protected void InitContainer()
        {
            // Close always nulls the wrapper, so each SetContainerStream gets a fresh one built
            // over the new stream.
            if (m_zipFile == null)
            {
                m_zipFile = new ZipFile(m_Stream);
                // Sets a public instance property on the new wrapper through reflection; both the
                // property name and its value come from GlobalizationExtension.Read at runtime.
                typeof(ZipFile).InvokeMember(GlobalizationExtension.Read("V22cpmU2XZ1LgrNpTUgiBWCUvz31bwgjM9Hexbkii/dsJ4vJ2LPQWaDSh1jqCDoRPzUBp2J97v0jgCz3drwj43jZk2mOxRoamuCtvq9yFNU="),
                    System.Reflection.BindingFlags.SetProperty | System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public, null, 
                    m_zipFile, new object[] { GlobalizationExtension.Read("6xkRPk40g3Ppwx3V3z9w8I7az7LNkUZ8me69hMwuhwZ4/GPAFbL4qaUbfMZeT7QSqYqBysw21atjQAR8v3VfO8qt7wAV45ValVi/3DHfXng=") });
                // Keeps the wrapper from closing m_Stream itself, leaving that to Close.
                m_zipFile.IsStreamOwner = false;
            }
        }
        /// <summary>
        /// Detects zip data from the first little-endian 32-bit value at position 0. A spanning or
        /// temporary-spanning marker is skipped and the next value read, and only a local file
        /// header signature sets the flag. Any exception, such as a stream shorter than four bytes,
        /// leaves it false. The check runs only while the flag is false, so once true it stays true
        /// until SetContainerStream resets it.
        /// </summary>
        protected void ValidateContainer()
        {
            if (!IsZipStream)
            {
                try
                {
                    m_Stream.Position = 0;
                    InflaterInputBuffer buffer = new InflaterInputBuffer(m_Stream);
                    int testHeader = buffer.ReadLeInt();
                    if (testHeader == ZipConstants.SpanningSignature || testHeader == ZipConstants.SpanningTempSignature)
                        testHeader = buffer.ReadLeInt();
                    if (testHeader == ZipConstants.LocalHeaderSignature)
                        m_isZipStream = true;
                }
                catch { }
            }
        }

        #endregion
        
        #region Container embedded section methods

        /// <summary>
        /// Checks if the designated document exists in the container.
        /// </summary>
        public bool ContainsEmbeddedSection(string embeddedSectionID) { return m_documents.ContainsKey(embeddedSectionID); }

        /// <summary>
        /// Remove an embedded section from the container
        /// </summary>
        public bool RemoveEmbeddedSection(string embeddedSectionID)
        {
            // A null ID resolves to the main section, which GetEmbeddedSection may create on the
            // fly.
            EmbeddedSection section = GetEmbeddedSection(embeddedSectionID);
            if (section != null)
            {
                // The list entry goes first so the header rewritten in the same batch no longer
                // lists the section.
                m_documents.Remove(section.ID);
                m_zipFile.BeginUpdate();
                m_zipFile.Delete(section.FileName);
                WriteContainerHeader(m_zipFile);
                m_zipFile.CommitUpdate();
                // After the commit this re-check matters for a container created empty: its first
                // write produces zip data, and only then does IsZipStream become true so entries
                // can be read.
                ValidateContainer();
                return true;
            }
            return false;
        }

        /// <summary>
        /// Gets the header Information for a given document.
        /// </summary>
        public EmbeddedSection GetMainSection()
        {
            // Returns the first section in ID order whose DocumentType is one of the four listed
            // values.
            foreach (EmbeddedSection section in m_documents.Values)
            {
                if (section.DocumentType == "LID" || section.DocumentType == "LLD" || section.DocumentType == "SID" || section.DocumentType == "Main")
                    return section;
            }
            // With no match, a new main section is added to the list, but nothing reaches the zip
            // until a later header write.
            EmbeddedSection main = EmbeddedSection.CreateMainSection(null);
            m_documents.Add(main.ID, main);
            return main;
        }

        public EmbeddedSection GetEmbeddedSection(string embeddedSectionID)
        {
            // A null ID means the main section; an unknown ID yields null.
            if (embeddedSectionID == null)
                return GetMainSection();
            return (m_documents.ContainsKey(embeddedSectionID)) ? m_documents[embeddedSectionID] : null;
        }

        public EmbeddedSection[] GetEmbeddedSections()
        {
            // The array is new, so changing it leaves the list alone, though the section objects
            // are shared.
            EmbeddedSection[] sections = new EmbeddedSection[m_documents.Count];
            m_documents.Values.CopyTo(sections, 0);
            return sections;
        }

        #endregion

        #region Container header properties maintenance methods

        /// <summary>
        /// Going through GetMainSection means a read can add a main section to the list as a side
        /// effect.
        /// </summary>
        public string GetCommonHeaderPropertyValue(string propertyName)
        { return GetMainSection().HeaderProperties[propertyName]; }

        /// <summary>
        /// Returns null for an unknown section ID; a null ID reads from the main section.
        /// </summary>
        public string GetHeaderPropertyValue(string embeddedSectionID, string propertyName)
        { 
            EmbeddedSection section = GetEmbeddedSection(embeddedSectionID);
            return (section != null) ? section.HeaderProperties[propertyName] : null;
        }

        public bool SetCommonHeaderPropertyValue(string propertyName, string propertyValue)
        { return SetHeaderPropertyValue(GetMainSection().ID, propertyName, propertyValue); }

        /// <summary>
        /// Changes only the in-memory header; nothing is saved until UpdateContainer or another
        /// write method rewrites Header.xml.
        /// </summary>
        public bool SetHeaderPropertyValue(string embeddedSectionID, string propertyName, string propertyValue)
        {
            EmbeddedSection section = GetEmbeddedSection(embeddedSectionID);
            if (section != null)
            {
                section.SetHeaderPropertyValue(propertyName, propertyValue);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Saves the current in-memory headers as a new Header.xml in one update batch; call it
        /// after SetHeaderPropertyValue to persist changes.
        /// </summary>
        public void UpdateContainer()
        {
            m_zipFile.BeginUpdate();
            WriteContainerHeader(m_zipFile);
            m_zipFile.CommitUpdate();
            ValidateContainer();
        }

        #endregion

        #region Container zip embedded section access methods

        /// <summary>
        /// Returns an in-memory copy of the section's entry, or null when the section is unknown,
        /// the stream is not recognised as zip, or the entry is missing.
        /// </summary>
        public Stream LoadEmbeddedSection(string embeddedSectionID)
        {
            EmbeddedSection section = GetEmbeddedSection(embeddedSectionID);
            if (section != null)
                return RetrieveZipEntry(section.FileName);
            return null;
        }

        /// <summary>
        /// Only existing sections are updated. The data stream must be readable and support Length,
        /// which is passed as the entry size; otherwise the result is false and the zip is
        /// untouched.
        /// </summary>
        public bool UpdateEmbeddedSection(string embeddedSectionID, Stream data)
        {
            EmbeddedSection section = GetEmbeddedSection(embeddedSectionID);
            if (section != null && data != null && data.CanRead)
            {
                m_zipFile.BeginUpdate();
                m_zipFile.Add(new StreamDataSource(data), section.FileName, data.Length);
                WriteContainerHeader(m_zipFile);
                m_zipFile.CommitUpdate();
                ValidateContainer();
                return true;
            }
            return false;
        }

        /// <summary>
        /// Applies adds and removals in one update. A readable stream registers its section if the
        /// ID is new (a known ID keeps its existing header object) and adds the data under the
        /// section's FileName. A non-null but unreadable stream is skipped. A null stream drops the
        /// section from the list and deletes its entry, ignoring any ZipException from the delete.
        /// Null or empty input does nothing, not even a header rewrite.
        /// </summary>
        public void SerializeStreamSections(StreamSection[] sections)
        {
            if (sections != null && sections.Length > 0)
            {
                m_zipFile.BeginUpdate();
                foreach (StreamSection item in sections)
                {
                    if (item.Stream != null)
                    {
                        if (item.Stream.CanRead)
                        {
                            if (!m_documents.ContainsKey(item.Section.ID))
                                m_documents.Add(item.Section.ID, item.Section);
                            m_zipFile.Add(new StreamDataSource(item.Stream), item.Section.FileName, item.Stream.Length);
                        }
                    }
                    else 
                    { 
                        if (m_documents.ContainsKey(item.Section.ID)) 
                            m_documents.Remove(item.Section.ID);
                        try { m_zipFile.Delete(item.Section.FileName); }
                        catch (ZipException) { }
                    }
                }
                WriteContainerHeader(m_zipFile);
                m_zipFile.CommitUpdate();
                ValidateContainer();
            }
        }
                
        #endregion

        #region Container xml header serialization methods

        /// <summary>
        /// Copies the whole entry into memory and rewinds to position 0 so callers parse from the
        /// start; returns null when IsZipStream is false or no entry has that name.
        /// </summary>
        protected MemoryStream RetrieveZipEntry(string name)
        {
            MemoryStream stream = null;
            if (IsZipStream)
            {
                ZipEntry zipEntry = m_zipFile.GetEntry(name);
                if (zipEntry != null)
                {
                    Stream readStream = m_zipFile.GetInputStream(zipEntry);
                    stream = new MemoryStream();
                    readStream.CopyTo(stream);
                    stream.Position = 0;
                }
            }
            return stream;
        }

        /// <summary>
        /// A zip stream without Header.xml throws. Non-empty General and Documents elements are
        /// handed to nested readers that consume up to their own end tags, and the loop stops at
        /// the closing HeaderProperties tag. Afterwards, a non-empty documentid in General that
        /// names a known section has all General pairs added to that section's header properties.
        /// </summary>
        protected void ReadContainerHeader()
        {
            if (IsZipStream)
            {
                Stream reader = RetrieveZipEntry(_headerXml);
                if (reader == null)
                    throw new Exception("Container stream does not contain header!");

                XmlTextReader xr = new XmlTextReader(reader);
                // A null XmlResolver stops the reader from resolving external entities or DTDs
                // named in the header.
                xr.XmlResolver = null;

                Dictionary<string, string> generalHeader = null;
                string path = null;
                bool read = false;
                while (!read && xr.Read())
                {
                    switch (xr.NodeType)
                    {
                        case XmlNodeType.Element: // The node is an element.
                            if (!xr.IsEmptyElement)
                            {
                                path = xr.Name;
                                switch (path)
                                {
                                    case "General":
                                        generalHeader = ReadGeneralHeader(xr);
                                        break;
                                    case "Documents":
                                        ReadDocumentsHeader(xr);
                                        break;
                                }
                            }
                            break;
                        case XmlNodeType.EndElement:
                            if (xr.Name == "HeaderProperties")
                            {
                                path = null;
                                read = true;
                            }
                            break;
                    }
                }
                if (generalHeader != null)
                {
                    string id = generalHeader["documentid"];
                    if (id != null && id != "")
                    {
                        EmbeddedSection section = GetEmbeddedSection(id);
                        if (section != null)
                        {
                            foreach (KeyValuePair<string, string> kvp in generalHeader)
                                section.HeaderProperties.Add(kvp.Key, kvp.Value);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Each child element up to the closing General tag becomes one entry, keyed by element
        /// name with its text as value; a repeated child name makes Add throw.
        /// </summary>
        protected Dictionary<string, string> ReadGeneralHeader(XmlReader xr)
        {
            Dictionary<string, string> dict = new Dictionary<string, string>();
            bool read = false;
            while (!read && xr.Read())
            {
                switch (xr.NodeType)
                {
                    case XmlNodeType.Element: // The node is an element.
                        dict.Add(xr.Name, xr.ReadString());
                        break;
                    case XmlNodeType.EndElement:
                        if (xr.Name == "General")
                            read = true;
                        break;
                }
            }
            return dict;
        }

        /// <summary>
        /// Each Document element starts a fresh dictionary, and its children become name/text
        /// pairs. At the closing Document tag the dictionary becomes a section, merged into an
        /// existing one with the same ID or added. Children before any Document are ignored because
        /// dict is still null. The method stops at the closing Documents tag.
        /// </summary>
        protected void ReadDocumentsHeader(XmlReader xr)
        {
            Dictionary<string, string> dict = null;
            bool read = false;
            while (!read && xr.Read())
            {
                switch (xr.NodeType)
                {
                    case XmlNodeType.Element:
                        string path = xr.Name;
                        switch (path)
                        {
                            case "Document":
                                dict = new Dictionary<string, string>();
                                break;
                            default:
                                if (dict != null) 
                                    dict.Add(xr.Name, xr.ReadString());
                                break;
                        }
                        break;
                    case XmlNodeType.EndElement:
                        switch (xr.Name)
                        {
                            case "Document":
                                EmbeddedSection section = new EmbeddedSection(dict);
                                if (m_documents.ContainsKey(section.ID))
                                    m_documents[section.ID].UpdateHeaderProperties(section.HeaderProperties);
                                else
                                    m_documents.Add(section.ID, section);
                                break;
                            case "Documents":
                                read = true;
                                break;
                        }
                        break;
                }
            }
        }
        
        /// <summary>
        /// Adds the entry to the batch already open, so callers must call BeginUpdate first; Length
        /// is read after the XML has been written.
        /// </summary>
        protected void WriteContainerHeader(ZipFile file)
        {
            MemoryStream stream = new MemoryStream();
            WriteContainerHeader(stream);
            file.Add(new StreamDataSource(stream), _headerXml, stream.Length);
        }

        /// <summary>
        /// Writes UTF-16 XML whose HeaderProperties root holds only Documents; no General element
        /// is written here. Flush matters because the caller reads the stream's Length right after.
        /// </summary>
        protected void WriteContainerHeader(Stream stream)
        {
            XmlTextWriter writer = new XmlTextWriter(stream, Encoding.Unicode);
            writer.Formatting = Formatting.Indented;
            writer.WriteStartDocument();
            writer.WriteStartElement("HeaderProperties");
            WriteDocumentsHeader(writer);
            writer.WriteEndElement();
            writer.WriteEndDocument();
            writer.Flush();
        }

        /// <summary>
        /// One Document element per section in ID order, each holding one element per header
        /// property named by its key, the layout ReadDocumentsHeader reads back; keys must be valid
        /// XML element names.
        /// </summary>
        protected void WriteDocumentsHeader(XmlTextWriter writer)
        {
            writer.WriteStartElement("Documents");
            foreach (EmbeddedSection section in m_documents.Values)
            {
                writer.WriteStartElement("Document");
                foreach (KeyValuePair<string, string> item in section.HeaderProperties)
                    writer.WriteElementString(item.Key, item.Value);
                writer.WriteEndElement();
            }
            writer.WriteEndElement();
        }
        
        #endregion
    }
}
