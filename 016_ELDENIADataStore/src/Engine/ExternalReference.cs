namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// A reference into another document: the document's external ID and the object's external
	/// ID there.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class ExternalReference
	{
		public static readonly ExternalReference Empty = new ExternalReference(null, null);

		private string m_document;
		private string m_object;

		public ExternalReference(string document, string obj)
		{
			m_document = document;
			m_object = obj;
		}

		public ExternalReference(SerializableObject obj)
			: this(((IExternalDataObject)((IAssociation)obj).Root).ExternalID, ((IExternalDataObject)obj).ExternalID)
		{
		}

		public string Document { get { return m_document; } }

		public string Object { get { return m_object; } }

		public override string ToString()
		{
			return (m_document == null && m_object == null) ? string.Empty : m_document + "|" + m_object;
		}
	}
}
