/*
 * Registers the documents this document refers to, keyed by their external ID. Add wraps each one
 * in a DocumentReference, and the indexer returns that wrapper or null.
 */
using System.Collections.Generic;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The other documents a document refers to, by their external ID.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class ExternalReferenceManager
	{
		/// <summary>
		/// One referenced document.
		/// </summary>
		public class DocumentReference
		{
			private IRootObject m_reference;

			public DocumentReference(IRootObject reference)
			{
				m_reference = reference;
			}

			public IRootObject Reference { get { return m_reference; } }
		}

		/// <summary>
		/// Keys use the default ordinal, case-sensitive comparison, unlike the case-insensitive
		/// external object list.
		/// </summary>
		private Dictionary<string, DocumentReference> m_documents = new Dictionary<string, DocumentReference>();

		public void Add(IRootObject document)
		{
			string id = ((IExternalDataObject)document).ExternalID;
			// Only the first document registered under an ID is kept; later ones with the same ID
			// are ignored.
			if (!m_documents.ContainsKey(id))
				m_documents.Add(id, new DocumentReference(document));
		}

		public DocumentReference this[string document]
		{
			get
			{
				DocumentReference reference;
				return m_documents.TryGetValue(document, out reference) ? reference : null;
			}
		}

		public int Count { get { return m_documents.Count; } }
	}
}
