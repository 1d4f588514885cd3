using System.Collections.Generic;
using System.Xml;

using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI
{
  public class XDocRegistry : Registry
  {
    private XmlDocument m_RegistryDocument;
    private RegistryFormat m_format;

    public XDocRegistry(string registryPath, RegistryFormat format)
    {
      m_format = format;
      Initialize(registryPath);
    }

    /// <summary>
    /// An empty or null path gives an in-memory registry seeded by RegistryElement and backed by a
    /// fresh MemoryStream that Save writes into.
    /// </summary>
    protected void Initialize(string registryPath)
    {
      m_RegistryDocument = new XmlDocument();

      if (registryPath != null && registryPath != "")
      {
        // The data layer must be loaded in the chosen format before the XmlDocument can read it.
        m_regStream.LoadDataLayer(registryPath, m_format);
        m_RegistryDocument.Load(m_regStream.DataLayer);
      }
      else
      {
        // Constructed for its side effect of creating the root element in this registry's
        // document.
        new RegistryElement(this);
        m_regStream.DataLayer = new System.IO.MemoryStream();
      }
    }

    public override CRegistryNode SelectSingleNode(string XPath)
    {
      XmlNode realNode = m_RegistryDocument.SelectSingleNode(XPath);
      if (realNode == null)
        return null;

      return new XDocRegistryNode(realNode);
    }

    public override IEnumerable<CRegistryNode> SelectNodes(string XPath)
    {
      foreach (XmlNode node in m_RegistryDocument.SelectNodes(XPath))
        yield return new XDocRegistryNode(node);
    }

		public override XmlDocument RegistryDocument
    {
      get { return m_RegistryDocument; }
    }

    /// <summary>
    /// Saves the registry on the disk.
    /// </summary>
    /// <param name="fileName"></param>
    public override void Save(string fileName)
    {
      // Resolves the existing root element so its checksum can be refreshed before writing.
      RegistryElement root = new RegistryElement(this);

      CRC32.CRC32 crc = new CRC32.CRC32();
      // The checksum is computed over the root node value and seeded with the previous checksum,
      // so it must be updated before the document is serialized.
      root.CheckSum = crc.CalcCRC32FromString(root.Node.Value, root.CheckSum);

      // The document is first written to the data layer stream, which is then persisted to
      // fileName in the registry format.
      // A fresh data layer: the one a registry was loaded from is read to its end (or read-only),
      // and writing there would append a second document.
      m_regStream.DataLayer = new System.IO.MemoryStream();
      m_RegistryDocument.Save(m_regStream.DataLayer);
      m_regStream.SaveDataLayer(fileName, m_format);
    }
  }


  public class XDocRegistryNode : CRegistryNode
  {
    private System.Xml.XmlNode m_Node;

    internal XDocRegistryNode(System.Xml.XmlNode oNode)
    {
      m_Node = oNode;
    }

    internal System.Xml.XmlNode Node
    {
      get { return m_Node; }
    }


    public override string Name
    {
      get
      {
        if (m_Node == null)
          return null;
        return m_Node.Name;
      }
    }

    public override CRegistryNode ParentNode
    {
      get
      {
        if (m_Node == null || m_Node.ParentNode == null)
          return null;
        return new XDocRegistryNode(m_Node.ParentNode);
      }
    }

    public override CRegistryNode SelectSingleNode(string XPath)
    {
      if (m_Node == null)
        return null;
      System.Xml.XmlNode realnode = m_Node.SelectSingleNode(XPath);
      if (realnode == null)
        return null;
      return new XDocRegistryNode(realnode);
    }

    public override IEnumerable<CRegistryNode> SelectNodes(string XPath)
    {
      if (m_Node != null)
        foreach (XmlNode node in m_Node.SelectNodes(XPath))
          yield return new XDocRegistryNode(node);
    }

    /// <summary>
    /// Returns null, not an empty array, when no matching children exist; each value is the child's
    /// InnerXml.
    /// </summary>
    public override string[] GetChildrenListValues(string ChildNodeName)
    {
      if (m_Node == null)
        return null;

      XmlNodeList nodeList = m_Node.SelectNodes(ChildNodeName);
      if (nodeList == null || nodeList.Count == 0)
        return null;

      System.Collections.ArrayList items = new System.Collections.ArrayList();
      foreach (XmlNode node in nodeList)
        items.Add(node.InnerXml);

      return (string[])items.ToArray(typeof(string));
    }

    public override AttributesList Attributes
    {
      get
      {
        if (m_Node != null)
          return new XDocAttributesList(m_Node.Attributes, m_Node);
        return null;
      }
    }

    /// <summary>
    /// Adds a registry node to the current one.
    /// Current instance is updated as follows :
    /// 1) A new child node is appended to current node children list. 
    /// 2) New node is appended at the end.
    /// </summary>
    /// <param name="name"></param>
    /// <returns></returns>
    public override CRegistryNode AddRegistryNode(string name)
    {
      if (m_Node != null)
      {
        System.Xml.XmlElement oNewNode = m_Node.OwnerDocument.CreateElement(name);
        m_Node.AppendChild(oNewNode);
        return new XDocRegistryNode(oNewNode);
      }
      return null;
    }

    /// <summary>
    /// A null refNode appends at the end; m_Node is used without a null check here, unlike
    /// AddRegistryNode.
    /// </summary>
    public override CRegistryNode InsertBefore(string name, CRegistryNode refNode)
    {
      System.Xml.XmlElement oNewNode = m_Node.OwnerDocument.CreateElement(name);
      if (refNode == null)
        m_Node.AppendChild(oNewNode);
      else
        m_Node.InsertBefore(oNewNode, (refNode as XDocRegistryNode).Node);

      return new XDocRegistryNode(oNewNode);
    }

    public override CRegistryNode InsertBefore(CRegistryNode newNode, CRegistryNode refNode)
    {
      if (refNode == null)
        m_Node.AppendChild((newNode as XDocRegistryNode).Node);
      else
        m_Node.InsertBefore((newNode as XDocRegistryNode).Node, (refNode as XDocRegistryNode).Node);

      return newNode;
    }

    /// <summary>
    /// Removes a node from the current one, given its tag name.
    /// Current instance is updated as follows :
    /// 1) Child node is removed from current node children list.
    /// </summary>
    /// <param name="name">Registry tag node name.</param>
    /// <returns>In case of success, removed node is returned. Otherwise null.</returns>
    public override CRegistryNode RemoveRegistryNode(string name)
    {
      CRegistryNode removed = null;
      if (m_Node != null)
      {
        System.Xml.XmlNode node = m_Node.SelectSingleNode(name);
        if (node != null)
          removed = new XDocRegistryNode(m_Node.RemoveChild(node));
      }
      return removed;
    }

    public override void RemoveAllChildren()
    {
      System.Xml.XmlNode next;
      // Walks backward and captures the previous sibling before removal, because removing a node
      // clears its sibling links.
      System.Xml.XmlNode node = m_Node.LastChild;
      while (node != null)
      {
        next = node;
        node = node.PreviousSibling;
        m_Node.RemoveChild(next);
      }
    }

    /// <summary>
    /// Removes a registry node from the current one.
    /// Current instance is updated as follows :
    /// 1) Child node is removed from current node children list.
    /// </summary>
    /// <param name="oChildNode"></param>
    /// <returns>In case of success, removed node is returned. Otherwise null.</returns>
    public override CRegistryNode RemoveRegistryNode(CRegistryNode oChildNode)
    {
      CRegistryNode removed = null;
      if (m_Node != null)
        removed = new XDocRegistryNode(m_Node.RemoveChild((oChildNode as XDocRegistryNode).Node));

      return removed;
    }

    public override string Value
    {
      // Reads and writes inner XML markup, so assigned text is parsed as XML.
      get { return m_Node.InnerXml; }
      set { m_Node.InnerXml = value; }
    }
  }

  public class XDocAttributesList : AttributesList
  {
    private System.Xml.XmlAttributeCollection m_AttCollection;
    private System.Xml.XmlNode m_Node;

    internal XDocAttributesList(System.Xml.XmlAttributeCollection oAttCollection, System.Xml.XmlNode node)
    {
      m_AttCollection = oAttCollection;
      m_Node = node;
    }

    public override string this[string key]
    {
      get 
      {
        System.Xml.XmlAttribute attribute = m_AttCollection[key];
        if (attribute != null)
          return attribute.Value;
        return null;
      }
      set
      {
        // The setter only updates an existing attribute; use AddAttribute to create one.
        System.Xml.XmlAttribute attribute = m_AttCollection[key];
        attribute.Value = value;
        m_AttCollection.SetNamedItem(attribute);
      }
    }

    /// <summary>
    /// Adds an attribute.
    /// To avoid duplicate attribute names, please use this[string key] property to set attribute value.
    /// </summary>
    /// <param name="key"></param>
    /// <param name="value"></param>
    public override void AddAttribute(string key, string value)
    {
      // Append replaces any existing attribute with the same name within the collection.
      System.Xml.XmlAttribute attribute = m_Node.OwnerDocument.CreateAttribute(key);
      attribute.Value = value;
      m_AttCollection.Append(attribute);
    }

    public override void RemoveAttribute(string key)
    {
      System.Xml.XmlAttribute attribute = m_AttCollection[key];
      m_AttCollection.Remove(attribute);
    }

    public override void ClearAttributes()
    {
      m_AttCollection.RemoveAll();
    }
  }
}
