// Stand-in for XFormz's Validator: checks the document against an XML schema; any error or warning stops the
// pipeline with an XmlSchemaValidationException.
using System.IO;
using System.Xml;
using System.Xml.Schema;

namespace XFormz
{
	public class Validator : Base
	{
		readonly XmlSchemaSet m_schemas = new XmlSchemaSet();

		public Validator(Stream schema)
		{
			m_schemas.Add(XmlSchema.Read(schema, null));
		}

		internal override XmlDocument Apply(XmlDocument doc)
		{
			doc.Schemas = m_schemas;
			doc.Validate((sender, e) => { throw e.Exception; });
			return doc;
		}
	}
}
