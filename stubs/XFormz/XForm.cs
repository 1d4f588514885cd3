// Stand-in for XFormz's XForm: an XSLT step with arguments. Between steps its result is a document; as the last
// step it writes the stylesheet's own output (xml, html or text); EscapeOutput writes non-ASCII characters as
// character references.
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Xsl;

namespace XFormz
{
	public class XForm : Base
	{
		readonly XslCompiledTransform m_xslt = new XslCompiledTransform();
		readonly XsltArgumentList m_args = new XsltArgumentList();
		bool m_bEscape = true;

		public XForm(Stream stylesheet)
		{
			using (XmlReader r = XmlReader.Create(stylesheet))
				m_xslt.Load(r);
		}

		public XsltArgumentList Args
		{
			get { return m_args; }
		}

		public bool EscapeOutput
		{
			get { return m_bEscape; }
			set { m_bEscape = value; }
		}

		internal override XmlDocument Apply(XmlDocument doc)
		{
			MemoryStream ms = new MemoryStream();
			m_xslt.Transform(doc, m_args, ms);
			ms.Position = 0;
			XmlDocument result = new XmlDocument();
			result.Load(ms);
			return result;
		}

		internal override void Write(XmlDocument doc, Stream output)
		{
			XmlWriterSettings settings = m_xslt.OutputSettings.Clone();
			settings.Encoding = m_bEscape ? (Encoding)new ASCIIEncoding() : new UTF8Encoding(false);
			settings.CloseOutput = false;
			using (XmlWriter w = XmlWriter.Create(output, settings))
				m_xslt.Transform(doc, m_args, w);
		}
	}
}
