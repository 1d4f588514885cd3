// Stand-in for XFormz's SimpleVisitor: runs each added operation on the nodes its XPath selects (with the added
// namespace prefixes); the operations may change the document it exposes.
using System.Collections;
using System.Collections.Generic;
using System.Xml;

namespace XFormz
{
	public class SimpleVisitor : Base
	{
		readonly List<string[]> m_namespaces = new List<string[]>();
		readonly List<CallbackOperation> m_ops = new List<CallbackOperation>();
		XmlDocument m_doc;

		public XmlDocument Document
		{
			get { return m_doc; }
		}

		public void AddOperation(string prefix, string ns, CallbackOperation op)
		{
			m_namespaces.Add(new string[] { prefix, ns });
			m_ops.Add(op);
		}

		internal override XmlDocument Apply(XmlDocument doc)
		{
			m_doc = doc;
			XmlNamespaceManager nsmgr = new XmlNamespaceManager(doc.NameTable);
			foreach (string[] ns in m_namespaces)
				nsmgr.AddNamespace(ns[0], ns[1]);
			foreach (CallbackOperation op in m_ops)
				op.Callback(this, new NodeSnapshot(doc.SelectNodes(op.XPath, nsmgr)));
			return doc;
		}

		/// <summary>The selected nodes taken at once, so an operation may remove them from the document.</summary>
		class NodeSnapshot : XmlNodeList
		{
			readonly List<XmlNode> m_nodes = new List<XmlNode>();

			internal NodeSnapshot(XmlNodeList nodes)
			{
				foreach (XmlNode n in nodes)
					m_nodes.Add(n);
			}

			public override int Count { get { return m_nodes.Count; } }
			public override XmlNode Item(int index) { return index < m_nodes.Count ? m_nodes[index] : null; }
			public override IEnumerator GetEnumerator() { return m_nodes.GetEnumerator(); }
		}
	}
}
