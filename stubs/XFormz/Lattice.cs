// Stand-in for XFormz's Lattice: loads the input (a file or a document), runs the added steps in order and writes
// the last result to the output stream, which is then rewound when it can be.
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;

namespace XFormz
{
	public class Lattice : IDisposable
	{
		readonly string m_path;
		readonly XmlDocument m_doc;
		readonly Stream m_output;
		readonly List<Base> m_steps = new List<Base>();

		public Lattice(string path, Stream output)
		{
			m_path = path;
			m_output = output;
		}

		public Lattice(XmlDocument doc, Stream output)
		{
			m_doc = doc;
			m_output = output;
		}

		public void Add(Base step)
		{
			m_steps.Add(step);
		}

		public void Run()
		{
			XmlDocument doc = m_doc;
			if (doc == null)
			{
				doc = new XmlDocument();
				doc.Load(m_path);
			}
			for (int i = 0; i < m_steps.Count - 1; i++)
				doc = m_steps[i].Apply(doc);
			if (m_steps.Count > 0)
				m_steps[m_steps.Count - 1].Write(doc, m_output);
			else
				doc.Save(m_output);
			m_output.Flush();
			if (m_output.CanSeek)
				m_output.Position = 0;
		}

		public void Dispose()
		{
			m_steps.Clear();
		}
	}
}
