/*
 * Holds host id entries, merges duplicates as they are added, and converts the list to and from a
 * hostidlist XML element. Each entry goes through the custom Add. That Add asks every existing
 * HostIDInfo whether the new one duplicates it, and if so updates that entry in place instead of
 * appending.
 */
using System.Collections.Generic;
using System.Xml;

namespace TorvaZa.SolviTo.FTACore
{
    public class HostIDList : List<HostIDInfo>
    {
        public HostIDList()
            : base()
        {
        }
        
        public HostIDList(HostIDList hostIDList)
            : base(hostIDList)
        {
        }

        /// <summary>
        /// Reads only direct child elements named hostid and ignores other nodes. Entries for which
        /// HostIDInfo.CreateFromXml returns null are dropped. Because entries go through Add,
        /// duplicates in the XML collapse into one entry.
        /// </summary>
        internal static HostIDList CreateFromXml(XmlElement element)
        {
            HostIDList hostIDList = new HostIDList();

            foreach (XmlNode subNode in element.ChildNodes)
            {
                if (subNode.NodeType == XmlNodeType.Element && subNode.Name == "hostid")
                {
                    XmlElement subElement = subNode as XmlElement;
                    if (subElement != null)
                    {
                        HostIDInfo host = HostIDInfo.CreateFromXml(subElement);
                        if (host != null)
                        {
                            hostIDList.Add(host);
                        }
                    }
                }
            }
            return hostIDList;
        }

        /// <summary>
        /// This hides List.Add rather than overriding it, so calls made through a
        /// List&lt;HostIDInfo&gt; reference append without the duplicate check. Only the first
        /// matching entry is updated.
        /// </summary>
        public void Add(HostIDInfo elementToAdd)
        {
            bool found = false;
            foreach (HostIDInfo element in this)
            {
                if (element.IsDuplicateOf(elementToAdd))
                {
                    element.Update(elementToAdd);
                    found = true;
                    break;
                }
            }
            if (!found)
            {
                base.Add(elementToAdd);
            }
        }

        /// <summary>
        /// Adds the elements in order through the merging Add, so a later duplicate updates the
        /// entry made by an earlier one.
        /// </summary>
        public void Add(params HostIDInfo[] elements)
        {
            foreach (HostIDInfo element in elements)
            {
                Add(element);
            }
        }

        /// <summary>
        /// Each HostIDInfo writes its own element inside the hostidlist wrapper, in list order.
        /// </summary>
        internal void WriteXml(XmlWriter writer)
        {
            writer.WriteStartElement("hostidlist");

            foreach (HostIDInfo element in this)
            {
                element.WriteXml(writer);
            }

            writer.WriteEndElement();
        }

    }
}
