using System;
using System.Xml;

namespace TorvaZa.SolviTo.FTACore
{
    /// <summary>
    /// One host ID (Ethernet address, disk serial, dongle ...) with its kind, its description and
    /// the name of the computer it belongs to. Written to and read from the host-ID transport file.
    /// </summary>
    public class HostIDInfo : IUnique<HostIDInfo>
    {
        private string hostID;
        private string description;
        private HostIDType type;
        private bool isLocal;
        private string name;

        public HostIDInfo(string hostID, string description, HostIDType type, bool isLocal)
        {
            this.hostID = hostID ?? string.Empty;
            this.description = description ?? string.Empty;
            this.type = type;
            this.isLocal = isLocal;
            // A host ID of this computer carries its name, so that it is known on another computer.
            this.name = isLocal ? Environment.MachineName : string.Empty;
        }

        public string HostID { get { return hostID; } }

        public HostIDType Type { get { return type; } }

        public bool IsLocal { get { return isLocal; } }

        /// <summary>
        /// Name of the computer the host ID belongs to; empty when not known.
        /// </summary>
        public string Name
        {
            get { return name; }
            set { name = value ?? string.Empty; }
        }

        public string ComputerName { get { return Name; } }

        public string UnformattedDescription { get { return description; } }

        /// <summary>
        /// The host ID followed by its description in brackets, or the host ID alone.
        /// </summary>
        public string Description
        {
            get
            {
                if (string.IsNullOrEmpty(description))
                {
                    return hostID;
                }
                return string.Format("{0} ({1})", hostID, description);
            }
        }

        public override string ToString()
        {
            return Description;
        }

        public bool IsDuplicateOf(HostIDInfo other)
        {
            return other != null && string.Equals(this.hostID, other.hostID, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// True when the text is this host ID or its description, ignoring case.
        /// </summary>
        public bool IsDuplicateOf(string text)
        {
            return string.Equals(this.hostID, text, StringComparison.OrdinalIgnoreCase)
                || string.Equals(this.Description, text, StringComparison.OrdinalIgnoreCase);
        }

        public void Update(HostIDInfo other)
        {
            if (!IsDuplicateOf(other))
            {
                return;
            }
            if (!string.IsNullOrEmpty(other.description))
            {
                this.description = other.description;
            }
            if (!string.IsNullOrEmpty(other.name))
            {
                this.name = other.name;
            }
            if (other.type != HostIDType.Unknown)
            {
                this.type = other.type;
            }
        }

        internal void WriteXml(XmlWriter writer)
        {
            writer.WriteStartElement("hostid");
            writer.WriteAttributeString("id", hostID);
            writer.WriteAttributeString("type", type.ToString());
            writer.WriteAttributeString("name", name);
            writer.WriteAttributeString("description", description);
            writer.WriteEndElement();
        }

        /// <summary>
        /// Null when the element has no id; an unknown type reads as Unknown. A host ID read from
        /// a file is not local.
        /// </summary>
        internal static HostIDInfo CreateFromXml(XmlElement element)
        {
            string id = element.GetAttribute("id");
            if (string.IsNullOrEmpty(id))
            {
                return null;
            }
            HostIDType type = HostIDType.Unknown;
            try
            {
                type = (HostIDType)Enum.Parse(typeof(HostIDType), element.GetAttribute("type"));
            }
            catch (ArgumentException)
            {
            }
            HostIDInfo info = new HostIDInfo(id, element.GetAttribute("description"), type, false);
            info.Name = element.GetAttribute("name");
            return info;
        }
    }
}
