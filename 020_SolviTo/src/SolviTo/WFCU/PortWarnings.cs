namespace SolviTo.WFCU
{
    using System.Collections;
    using System.Security;
    using System.Text;
    using System.Xml;

    /// <summary>
    /// Class that keeps track of any warnings found during processing a file
    /// commonly in a BuildCommandBatch or ProcessCommandBatch function of a plugin
    /// </summary>
    internal class PortWarnings
    {
        /// <summary>
        /// Holds PortInfo entries in the order they were added. Duplicates are kept, so the same
        /// port can be reported twice.
        /// </summary>
        ArrayList _badPorts;
        string _identifier;

        /// <summary>
        /// Initializes a new instance of the <see cref="PortWarnings"/> class.
        /// </summary>
        public PortWarnings()
        {
            _badPorts = new ArrayList();
        }

        /// <summary>
        /// Gets or sets the Identifier typically used for the file being processed when the error occured
        /// </summary>
        /// <value>The identifier.</value>
        public string Identifier
        {
            get
            {
                return _identifier;
            }
            set
            {
                _identifier = value;
            }
        }
        
        /// <summary>
        /// Figures out if there are warnings to return
        /// </summary>
        /// <returns>Returns 'true' if there is warning data</returns>
        public bool HaveWarnings()
        {
            return (_badPorts.Count > 0);
        }

        /// <summary>
        /// Records a port warning about a given port
        /// </summary>
        /// <param name="port">PortInfo for the 'port' that is causing the warning</param>
        public void AddPortWarning(PortInfo port)
        {
            _badPorts.Add(port);
        }

        /// <summary>
        /// Empties the recorded ports but leaves Identifier as it is, so set a new Identifier
        /// before reusing the instance for another file.
        /// </summary>
        public void Clear()
        {
            _badPorts.Clear();
        }

        /// <summary>
        /// Generates the markup for all the warnings.
        /// </summary>
        /// <param name="doc">The xml document we are going to append to, presumably the one passed into the process or build functions</param>
        public void GenerateMarkup( XmlDocument doc )
        {
            XmlNamespaceManager nsmgr = new XmlNamespaceManager( doc.NameTable );
            // The "w" prefix is bound to the WFCU schema namespace below. The XPath then matches
            // PortExceptionList at any depth, whatever prefix the document itself uses.
            string xpath = string.Format( "//{0}:{1}", "w", "PortExceptionList" );
            nsmgr.AddNamespace( "w", "urn://www.solvito.net/schema/2004/WFCU" );
         
            // With no recorded ports, nothing is logged and the document is not changed.
            if ( HaveWarnings() == true )
            {
                XmlNode answerNode;
                XmlNode questionNode;
								StringBuilder errorMsg = new StringBuilder();
                StringBuilder notificationMessage = new StringBuilder();
                
                // errorMsg becomes one plain-text line for the event log. notificationMessage
                // carries the same content as markup for the results document.
                errorMsg.AppendFormat( "{0}: ", Identifier );

                notificationMessage.AppendFormat("<p>{0}</p>",SecurityElement.Escape(errorMsg.ToString()));

                string str = WFCUHelpers.GetStringFromResourceID( "PORTS_WARNING", "GeneralStrings" );
                errorMsg.AppendFormat( str  );
                // The resource string goes into the markup without escaping. It must already be
                // valid XML text, or the InnerXml assignment below throws.
                notificationMessage.AppendFormat("<p>{0}</p>", str);
        
                foreach (PortInfo badPort in _badPorts)
                {
                    string portNameStr = WFCUHelpers.GetStringFromResourceID( "PORTNAME", "GeneralStrings" );
                    string errorStr = string.Format( "{0}: {1}", portNameStr, badPort.PortName );
                    errorMsg.AppendFormat( " {0}",errorStr );
                    // Each port opens two nested lists, and both are closed after the checks so
                    // the fragment stays well-formed.
                    notificationMessage.AppendFormat("<ul type = \"disk\">{0}", SecurityElement.Escape(errorStr));
                    notificationMessage.AppendFormat("<ul type = \"disk\">");

                    // A port can fail both checks, and each failing field adds its own list item.
                    // The valid range is 1 to 65535, so 0 or 70000 is reported.
                    if (badPort.PortNumber < 1 || badPort.PortNumber > 65535)
                    {
                        string portNumberStr = WFCUHelpers.GetStringFromResourceID( "PORTNUNMBER", "GeneralStrings" );
                        errorMsg.AppendFormat( " {0} = {1}",portNumberStr, badPort.PortNumber.ToString() );
                        notificationMessage.AppendFormat("<li>Invalid port number = {0}</li>",badPort.PortNumber);
                    }
                    // The comparison is case-sensitive, so "tcp" is reported as an invalid type.
                    if ((badPort.PortType != "TCP") &&
                        (badPort.PortType != "UDP"))
                    {
                        string portTypeStr = WFCUHelpers.GetStringFromResourceID( "PORTTYPE", "GeneralStrings" );
                        errorMsg.AppendFormat( " {0} = {1}",portTypeStr, badPort.PortType );
                        notificationMessage.AppendFormat("<li>Invalid port type = {0}</li>",SecurityElement.Escape(badPort.PortType));
                    }
                    notificationMessage.AppendFormat("</ul>");
                    notificationMessage.AppendFormat("</ul>");
                }
                // The event is recorded even when the document has no PortExceptionList node.
                EventMgr.GlobalInstance.RecordEvent( errorMsg.ToString(), WFCUEventType.WARNING);


                // Only the first PortExceptionList match gets the Question. It is prepended, so
                // the warning comes before the existing children.
                questionNode = doc.SelectSingleNode(xpath, nsmgr); 
                if (questionNode != null)
                {
                    answerNode = doc.CreateElement("faq", "Question", "urn://www.solvito.net/schema/2004/WFCU/Results");
                    answerNode.InnerText = string.Format("{0}: Questionable Input", Identifier);
                    questionNode.PrependChild(answerNode);
                    XmlDocumentFragment answerFragment = doc.CreateDocumentFragment() ;   
                    // Parsing the built markup throws XmlException if any text inserted unescaped
                    // is not well-formed.
                    answerFragment.InnerXml = notificationMessage.ToString();
                    XmlNode answern = doc.CreateElement("faq", "Answer", "urn://www.solvito.net/schema/2004/WFCU/Results") ;
                    answern.AppendChild(answerFragment);
                    answerNode.AppendChild(answern);
                }
            }
                    
            return;
        }
    }
}
