using System.Collections.Generic;

namespace ELDENIA.DataStore
{
	/// <summary>
	/// One document of the container: its entry in Header.xml. The section's own keys (id,
	/// filename, documenttype) are header properties like any other, so they are written and read
	/// back with the rest.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class EmbeddedSection
	{
		public const string IdKey = "id";
		public const string FileNameKey = "filename";
		public const string DocumentTypeKey = "documenttype";
		public const string MainSectionID = "Main";

		private Dictionary<string, string> m_headerProperties;

		public EmbeddedSection(Dictionary<string, string> headerProperties)
		{
			m_headerProperties = (headerProperties != null) ? headerProperties : new Dictionary<string, string>();
		}

		#region static

		/// <summary>
		/// The main section holds the root object's data; a null ID takes the default "Main".
		/// </summary>
		public static EmbeddedSection CreateMainSection(string id)
		{
			if (id == null) id = MainSectionID;
			return CreateEmbeddedSection(id, id + ".xml", "Main");
		}

		public static EmbeddedSection CreateEmbeddedSection(string id, string fileName, string documentType)
		{
			Dictionary<string, string> properties = new Dictionary<string, string>();
			properties[IdKey] = id;
			properties[FileNameKey] = fileName;
			properties[DocumentTypeKey] = documentType;
			return new EmbeddedSection(properties);
		}

		#endregion

		public string ID { get { return GetValue(IdKey); } }

		public string FileName { get { return GetValue(FileNameKey); } }

		public string DocumentType { get { return GetValue(DocumentTypeKey); } }

		public Dictionary<string, string> HeaderProperties { get { return m_headerProperties; } }

		private string GetValue(string key)
		{
			string value;
			return m_headerProperties.TryGetValue(key, out value) ? value : null;
		}

		public void SetHeaderPropertyValue(string propertyName, string propertyValue)
		{
			m_headerProperties[propertyName] = propertyValue;
		}

		/// <summary>
		/// Values of the given set replace or join this section's own.
		/// </summary>
		public void UpdateHeaderProperties(Dictionary<string, string> headerProperties)
		{
			foreach (KeyValuePair<string, string> item in headerProperties)
				m_headerProperties[item.Key] = item.Value;
		}
	}
}
