using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Keeps a document: creates, loads and saves the root object through the zip container (the
	/// root object's XML in the main section, the header values in Header.xml, resource streams in
	/// sections of their own), and holds the document's object lists (by ID, by external ID, class
	/// indexes, referenced documents), its header values and its dirty state. A new document has no
	/// container until it needs one (a stream section or a save).
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class RootSerializer : IUniqueness, IDisposable
	{
		/// <summary>
		/// Mask of a document save: the document data (1) and the header values (4).
		/// </summary>
		public const int DocumentSerializationMask = 1 | 4;

		private IRootObject m_root;
		private Container m_container;
		private FileInfo m_document;
		private StreamSections m_sections;
		private Dictionary<string, string> m_header = new Dictionary<string, string>();
		private GlobalObjectList m_gol = new GlobalObjectList();
		private ExternalObjectList m_eol = new ExternalObjectList();
		private ClassIndexList m_classIndexes = new ClassIndexList();
		private ExternalReferenceManager m_externalReferences = new ExternalReferenceManager();
		private bool m_isDirty;

		public RootSerializer(IRootObject root)
		{
			m_root = root;
		}

		public event NotifyEventHandler Notify;

		#region lists and state
		public GlobalObjectList GOL { get { return m_gol; } }

		public ExternalObjectList EOL { get { return m_eol; } }

		public ClassIndexList ClassIndexes { get { return m_classIndexes; } }

		public ExternalReferenceManager ExternalReferences { get { return m_externalReferences; } }

		public bool IsDirty { get { return m_isDirty; } set { m_isDirty = value; } }

		public bool IsReadOnly { get { return (m_container != null) && m_container.IsReadOnly; } }

		/// <summary>
		/// The document's file; null for a document in memory or on a stream.
		/// </summary>
		public FileInfo Document { get { return m_document; } }

		/// <summary>
		/// The document's stream sections (embedded resources); saved with the document.
		/// </summary>
		public StreamSections Sections
		{
			get
			{
				if (m_sections == null)
				{
					if (m_container == null) m_container = new Container(new MemoryStream());
					m_sections = new StreamSections(m_container);
				}
				return m_sections;
			}
		}

		public void PerformNotify(object sender, NotifyEventArgs e)
		{
			if (Notify != null) Notify(sender, e);
		}
		#endregion

		#region header
		public string GetHeaderPropertyValue(string name)
		{
			string value;
			return m_header.TryGetValue(name, out value) ? value : null;
		}

		public void SetHeaderPropertyValue(string name, string value)
		{
			m_header[name] = value;
		}

		/// <summary>
		/// Makes sure the header has the value, and the root object's header property of that alias
		/// too: a value missing on one side is taken from the other, else it is empty.
		/// </summary>
		public void ValidateHeaderProperty(string name)
		{
			ISerializableObject root = m_root as ISerializableObject;
			int index = -1;
			if (root != null)
				for (int i = 0; i < root.TypeProperties.Length; i++)
					if (root.TypeProperties[i].Type == DataPropertyType.Header && root.TypeProperties[i].Alias == name) index = i;

			string value = GetHeaderPropertyValue(name);
			if (value == null && index >= 0 && root.Properties[index] != null) value = root.Properties[index].ToString();
			if (value == null) value = string.Empty;
			m_header[name] = value;
			if (index >= 0 && root.Properties[index] == null) root.Properties[index] = value;
		}
		#endregion

		#region load
		/// <summary>
		/// Opens the document file (read-only when writing is refused), or starts a new document in
		/// memory when file is null. A file with no document data starts a new document in it.
		/// </summary>
		public void InitializeDocumentDataFC(FileInfo file, bool writeAccess)
		{
			Close();
			m_document = file;
			if (file != null)
			{
				m_container = new Container(file, writeAccess);
				LoadRoot();
			}
			else
				NewRoot();
		}

		public void InitializeDocumentDataStream(Stream dataStream)
		{
			Close();
			m_container = new Container(dataStream);
			LoadRoot();
		}

		private void LoadRoot()
		{
			Stream data = m_container.LoadEmbeddedSection(null);
			if (data == null)
			{
				NewRoot();
				return;
			}
			m_header.Clear();
			foreach (KeyValuePair<string, string> item in m_container.GetMainSection().HeaderProperties)
				if (item.Key != EmbeddedSection.IdKey && item.Key != EmbeddedSection.FileNameKey && item.Key != EmbeddedSection.DocumentTypeKey)
					m_header[item.Key] = item.Value;

			// The stored version is checked before any data is read.
			m_root.CompareVersions();

			XmlReader reader = CreateXmlReader(data);
			((ISerializable)m_root).Initialize(new InitStructure(m_root, null));
			((IXmlSerializable)m_root).ReadXml(reader);
			((ISerializable)m_root).Validate();
			m_isDirty = false;
		}

		private void NewRoot()
		{
			((ISerializable)m_root).Initialize(new InitStructure(m_root, null));
			((ISerializable)m_root).Validate();
			m_root.HeaderValidation();
			m_isDirty = false;
		}
		#endregion

		#region save
		/// <summary>
		/// Saves the document to the file: the same file, a copy of the document file under the new
		/// path, or a new file for a document that had none.
		/// </summary>
		public void SaveDocumentDataFC(string path)
		{
			m_root.HeaderValidation();
			MemoryStream data = SerializeRoot();
			FileInfo target = new FileInfo(path);

			if (m_container == null)
			{
				m_container = new Container();
				m_container.CreateFile(target);
			}
			else if (m_document == null)
			{
				if (m_sections != null) m_sections.Save();
				Container file = new Container();
				file.CreateFile(target);
				CopySections(m_container, file);
				m_container.Dispose();
				m_container = file;
				m_sections = null;
			}
			else if (string.Compare(target.FullName, m_document.FullName, true) != 0)
			{
				m_container.SetContainerFile(target);
			}
			m_document = target;

			WriteRoot(m_container, data);
			if (m_sections != null) m_sections.Save();
			m_isDirty = false;
		}

		/// <summary>
		/// Writes the whole document, sections included, to the stream.
		/// </summary>
		public void SaveDocumentDataStream(Stream dataStream)
		{
			m_root.HeaderValidation();
			MemoryStream data = SerializeRoot();
			if (m_sections != null && !m_container.IsReadOnly) m_sections.Save();

			MemoryStream buffer = new MemoryStream();
			Container container = new Container(buffer);
			if (m_container != null) CopySections(m_container, container);
			WriteRoot(container, data);
			byte[] bytes = buffer.ToArray();
			container.Dispose();

			dataStream.Write(bytes, 0, bytes.Length);
			dataStream.Flush();
			m_isDirty = false;
		}

		private MemoryStream SerializeRoot()
		{
			MemoryStream stream = new MemoryStream();
			XmlTextWriter writer = new XmlTextWriter(stream, Encoding.UTF8);
			writer.WriteStartDocument();
			writer.WriteStartElement(m_root.GetType().Name);
			((IXmlSerializable)m_root).WriteXml(writer, DocumentSerializationMask);
			writer.WriteEndElement();
			writer.WriteEndDocument();
			writer.Flush();
			stream.Position = 0;
			return stream;
		}

		private void WriteRoot(Container container, MemoryStream data)
		{
			EmbeddedSection main = container.GetMainSection();
			foreach (KeyValuePair<string, string> item in m_header)
				container.SetHeaderPropertyValue(main.ID, item.Key, item.Value);
			container.UpdateEmbeddedSection(main.ID, data);
		}

		private static void CopySections(Container source, Container target)
		{
			EmbeddedSection main = source.GetMainSection();
			List<StreamSection> sections = new List<StreamSection>();
			foreach (EmbeddedSection section in source.GetEmbeddedSections())
			{
				if (section == main) continue;
				Stream stream = source.LoadEmbeddedSection(section.ID);
				if (stream != null) sections.Add(new StreamSection(section, stream));
			}
			target.SerializeStreamSections(sections.ToArray());
		}
		#endregion

		#region helpers
		/// <summary>
		/// Reader of store XML: whitespace between elements is skipped, no DTD or entity is fetched.
		/// </summary>
		public static XmlReader CreateXmlReader(Stream data)
		{
			XmlTextReader reader = new XmlTextReader(data);
			reader.WhitespaceHandling = WhitespaceHandling.None;
			reader.XmlResolver = null;
			reader.MoveToContent();
			return reader;
		}

		public static XmlReader CreateXmlReader(string data)
		{
			XmlTextReader reader = new XmlTextReader(new StringReader(data));
			reader.WhitespaceHandling = WhitespaceHandling.None;
			reader.XmlResolver = null;
			reader.MoveToContent();
			return reader;
		}

		/// <summary>
		/// True when obj is the clone or the original of target (they share values by design).
		/// </summary>
		public static bool IsCloneOf(object obj, object target)
		{
			ICloneable cloneable = target as ICloneable;
			return cloneable != null && (obj == cloneable.Original || obj == cloneable.Clone);
		}

		/// <summary>
		/// The first value not taken in the scope: the value's text without its trailing number,
		/// followed by 1, 2, ... (e.g. "Queue 1" taken gives "Queue 2"; "Queue" gives "Queue 1").
		/// </summary>
		public static object GenerateUniqueValue(IUniqueness scope, SerializableObject target, TypePropertiesArray typeProperties, int propertyIndex, object value, Comparer comparer)
		{
			string text = Convertible.IsEmpty(value) ? target.GetType().Name : Convert.ToString(value, Convertible.UsedCulture);
			string prefix = text.TrimEnd('0', '1', '2', '3', '4', '5', '6', '7', '8', '9');
			if (prefix == text) prefix = text + " ";
			for (int i = 1; ; i++)
			{
				string candidate = prefix + i.ToString(Convertible.UsedCulture);
				if (scope.IsObjectPropertyUnique(target, typeProperties, propertyIndex, candidate, comparer))
					return candidate;
			}
		}
		#endregion

		#region IUniqueness (class scope)
		/// <summary>
		/// Unique among all objects of the target's class in the document.
		/// </summary>
		public bool IsObjectPropertyUnique(SerializableObject target, TypePropertiesArray typeProperties, int propertyIndex, object value, Comparer comparer)
		{
			string classID = ((IDataObject)target).IDPrefix;
			foreach (DictionaryEntry entry in m_gol.GetDataObjectHashtable(classID))
			{
				ISerializableObject obj = entry.Value as ISerializableObject;
				if (obj == null || obj == (object)target || IsCloneOf(obj, target)) continue;
				if (propertyIndex < obj.Properties.Length && comparer.Compare(obj.Properties[propertyIndex], value) == 0)
					return false;
			}
			return true;
		}

		public object GenerateUniqueValue(SerializableObject target, TypePropertiesArray typeProperties, int propertyIndex, object value, Comparer comparer)
		{
			return GenerateUniqueValue(this, target, typeProperties, propertyIndex, value, comparer);
		}
		#endregion

		public void Close()
		{
			if (m_sections != null) { m_sections.Dispose(); m_sections = null; }
			if (m_container != null) { m_container.Dispose(); m_container = null; }
		}

		public void Dispose()
		{
			Close();
		}
	}
}
