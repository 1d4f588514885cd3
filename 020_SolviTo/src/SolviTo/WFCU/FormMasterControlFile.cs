using System;
using System.Collections;
using System.IO;
using System.Xml;
using System.Windows.Forms;

namespace SolviTo.WFCU
{
	/// <summary>
	/// Summary description for FormMasterControlFile.
	/// </summary>
	public class FormMasterControlFile
	{
		/// <summary>
		/// Holds XmlDocument items. Index 0 becomes the master and is changed in place; the others
		/// are only read.
		/// </summary>
		ArrayList m_ControlFileList;
		XmlDocument m_MasterFile;
		XmlNamespaceManager m_nsmgrMaster;
		/// <summary>
		/// Set only by CheckForDCOM and never set back to false, so one file with DCOM enabled is
		/// enough.
		/// </summary>
		bool		m_bDCOMConfig;
        /// <summary>
        /// Set only by CheckForIISOpen and never set back to false.
        /// </summary>
        bool        m_bIISOpen;

		/// <summary>
		/// Keeps a reference to the caller's list. Nothing is read until FormFile runs.
		/// </summary>
		public FormMasterControlFile(ArrayList ControlFileList)
		{
			m_ControlFileList = ControlFileList;
		}
	
		//properties
		public XmlDocument MasterFile
		{
			get {return m_MasterFile;}
		}

		public bool bDCOMConfig
		{
			get { return m_bDCOMConfig;}
		}	
        
        public bool bIISOpen
        {
            get { return m_bIISOpen; }
        }	

		#region C# Conversion - Methods




		/// <summary>
		/// Merges every later file into the first, adds a port exception for each local IIS binding
		/// when any file has IIS settings, then saves the master. With an empty or one-item list
		/// the loop never runs, so the result is true unless an exception reaches the outer catch.
		/// </summary>
		public bool FormFile()
		{
			bool		bOK = true;
			bool		bOKCompare = true;
			bool		bOKNADA = true;   
			bool		bKeepDcom = false;

            bool bOKICMP = true;
            bool bOKNADA1 = true;
            bool bKeepIISOpen = false;
          

            // An exception that reaches the outer catch is logged and gives false. Changes already
            // made to the master stay, but the save is skipped.
            try
			{				
				//if there are any files in the list containing control settings,
				//	merge settings in second file with master file
				if (m_ControlFileList.Count != 0)
				{
					//assume first file is the master
					m_MasterFile = (XmlDocument)m_ControlFileList[0];

					//build namespace manager for Master file
					m_nsmgrMaster = new XmlNamespaceManager(m_MasterFile.NameTable);
					//add appropriate namespaces to manager for query
					m_nsmgrMaster.AddNamespace("w",
						"urn://www.solvito.net/schema/2004/WFCU");
					// Both prefixes are needed: "w" for the schema elements and "faq" for the
					// Question nodes that MergeQuestionableInput picks up.
					m_nsmgrMaster.AddNamespace("faq",
						"urn://www.solvito.net/schema/2004/WFCU/Results");

					//NOTE: only need to scan master file for DCOM configuration, others will scan thereafter
					bKeepDcom = CheckForDCOM(m_MasterFile, m_nsmgrMaster);


                    // The master is checked once here. Each compare file is OR-ed in inside the
                    // loop, so any single file with an IISWebServiceConfig node turns this on.
                    bKeepIISOpen = CheckForIISOpen(m_MasterFile, m_nsmgrMaster);


					//loop through rest of files in list, comparing and updating master
					for (int i = 1; i < m_ControlFileList.Count; i++)
					{
						// Each compare file gets its own namespace manager built on its own name
						// table, with the same prefixes and URIs as the master's.
						XmlDocument xdCompare = (XmlDocument) m_ControlFileList[i];

						//build namespace manager for Compare file
						XmlNamespaceManager nsmgrCompare = new XmlNamespaceManager(xdCompare.NameTable);
						//add appropriate namespaces to manager for query
						nsmgrCompare.AddNamespace("w",
							"urn://www.solvito.net/schema/2004/WFCU");
						nsmgrCompare.AddNamespace("faq",
							"urn://www.solvito.net/schema/2004/WFCU/Results");

                        // This runs before MergeQuestionableInput so it can create
                        // ProcessExceptionList at the front of FirewallConfig. GetMasterListNode
                        // would instead append that list at the end.
                        bOKNADA = CompareAuthorizedAppsNodes(xdCompare, nsmgrCompare);

                        // SelectNodes returns an empty list, never null, so this call always asks
                        // GetMasterListNode for all three lists. Once FirewallConfig exists, every
                        // list is present and the compare calls below reuse them.
                        bOKNADA1 = MergeQuestionableInput(xdCompare, nsmgrCompare);
						// Ports match on portNumber and portType together, so 80/TCP and 80/UDP
						// remain two entries.
						bOKCompare = ComparePorts(xdCompare, nsmgrCompare);
                        bOKICMP = CompareICMPSettings(xdCompare, nsmgrCompare);
  
                        //build list of only DCOM related items if any file indicates DCOM configuration was detected
                        bKeepDcom = CheckForDCOM(xdCompare, nsmgrCompare) || bKeepDcom;


                        //keep track of the iis settings, if any gets set it remains.
                        bKeepIISOpen = bKeepIISOpen || CheckForIISOpen(xdCompare, nsmgrCompare);


						// Only keep bOK = true, if no step failed
						bOK = (bOK == false || bOKNADA == false || bOKCompare == false || bOKICMP == false || bKeepDcom == false || bOKNADA1 == false) ? false : true;


                    }// End for - Goes through all of the available config files
				} //End If

				//if there is a master in the master list
				if (m_MasterFile != null)
				{
                    // True only when the master or some compare file holds an IISWebServiceConfig
                    // node.
                    if(bKeepIISOpen)
                    {
                        // Only COM and missing-file or missing-folder errors are logged here, and
                        // the save below still runs. Any other exception reaches the outer catch
                        // and skips the save.
                        try
                        {
                            //Time to add iis sites that need to be connected to to the master list...with a WFCU header.

                            //Consistent namespace prefix for XmlElements
                            string NAMESPACE_PREFIX = string.Empty;

                            //Just in case the exception list doesn't exist on the master, make it.
                            string sPath = string.Format("//{0}:{1}", "w", "PortExceptionList");

                            //xmlElement to make the addition easier.
                            XmlNode xTempPEL = null;
                            XmlElement xPEL = null;

                            // The "//" query is document-wide, so a PortExceptionList anywhere in
                            // the master is reused.
                            xTempPEL = m_MasterFile.SelectSingleNode(sPath, m_nsmgrMaster);
                            xPEL = (XmlElement)xTempPEL;

                            if (xTempPEL == null)
                            {
                                // The empty prefix with the WFCU URI keeps the element in that
                                // namespace, so later "w:" queries still match it.
                                xPEL = m_MasterFile.CreateElement(NAMESPACE_PREFIX, "PortExceptionList",
                                    "urn://www.solvito.net/schema/2004/WFCU");

                                //This add's it as direct child of the FirewallConfig node.

                                //Make the query.
                                sPath = string.Format("//{0}:{1}", "w",
                                    "FirewallConfig");

                                // If FirewallConfig is missing, AppendChild throws
                                // NullReferenceException. The outer catch logs it and the file is
                                // not saved.
                                XmlNode xFWC = m_MasterFile.SelectSingleNode(sPath, m_nsmgrMaster);

                                //add it at the end
                                xFWC.AppendChild(xPEL);

                            }
                            //xPEL is now an element that will be valid.

                            IISHelpers.ServerWrapper[] IISWebSites = IISHelpers.ServerWrapper.CreateWrapperArray();

                            // Each binding is appended without checking for an existing
                            // portNumber/portType match. A site with several bindings gets several
                            // entries.
                            if (IISWebSites.Length != 0)
                            {
                                //Go through the webserver object to get the exceptions.
                                for (int i = 0; i < IISWebSites.Length; i++)
                                {
                                    // For a site named "Default Web Site" bound to port 80, this
                                    // gives DisplayName "IIS: Default Web Site", portNumber "80"
                                    // and portType "TCP".
                                    XmlElement xPE = m_MasterFile.CreateElement(NAMESPACE_PREFIX, "PortException",
                                        "urn://www.solvito.net/schema/2004/WFCU");

                                    XmlElement xDN = m_MasterFile.CreateElement(NAMESPACE_PREFIX, "DisplayName",
                                        "urn://www.solvito.net/schema/2004/WFCU");
                                    XmlElement xDesc = m_MasterFile.CreateElement(NAMESPACE_PREFIX, "Description",
                                         "urn://www.solvito.net/schema/2004/WFCU");


                                    //Put display name and description in the port exception node
                                    xDN.AppendChild(m_MasterFile.CreateTextNode(String.Format("IIS: {0}",
                                        IISWebSites[i].Name)));
                                    xPE.AppendChild(xDN);

                                    xDesc.AppendChild(m_MasterFile.CreateTextNode(WFCUHelpers.GetStringFromResourceID(
                                        "IIS_WEBSERVICE_FMT", "GeneralStrings",
                                        IISWebSites[i].Name, IISWebSites[i].Port)));

                                    xPE.AppendChild(xDesc);


                                    //Attributes
                                    xPE.SetAttribute("portNumber", IISWebSites[i].Port.ToString());
                                    // Every IIS binding is recorded as TCP, https bindings
                                    // included.
                                    xPE.SetAttribute("portType", "TCP");


                                    // Add that port exception to the port exception list.
                                    xPEL.AppendChild(xPE);

                                }
                            }

                        }
                        catch (System.Runtime.InteropServices.COMException Ex)
                        {
                            // Uses the same event id as the failures inside CheckForIISOpen.
                            EventMgr.GlobalInstance.RecordEvent("ERR_MASTERFILE_IISOPEN", 
                                WFCUEventType.ERROR, Ex);
                        }
                        catch (FileNotFoundException Ex)
                        {
                            EventMgr.GlobalInstance.RecordEvent("ERR_MASTERFILE_IISOPEN",
                                WFCUEventType.ERROR, Ex);
                        }
                        catch (DirectoryNotFoundException Ex)
                        {
                            EventMgr.GlobalInstance.RecordEvent("ERR_MASTERFILE_IISOPEN",
                                WFCUEventType.ERROR, Ex);
                        }
                        

                    }//End if - ISSServers need to be entered in.



                    //Now try a save
					WFCUHelpers.SaveToFile(m_MasterFile, "WFCUResultMasterControlFile.xml");

				} //End if - There is a control file
			}
				//Sticky situation
			catch (Exception e)
			{
				//Catch it, but let user know only log it.
				EventMgr.GlobalInstance.RecordEvent("ERR_MASTERFILE", WFCUEventType.ERROR, e);
				// Steps that catch their own exceptions report through their return values instead
				// of through this catch.
				bOK = false;
			}

			//true if no errors, false otherwise 
			return bOK;
		}// End FormFile

		/// <summary>
		/// Copies the compare file's ProcessException nodes into the master's ProcessExceptionList
		/// and skips any whose pathName already appears in the master. When the master has none
		/// yet, every node is copied as is, including duplicates within the compare file. A node
		/// without pathName throws, and the method logs and returns false with earlier copies kept.
		/// </summary>
		private bool CompareAuthorizedAppsNodes(XmlDocument CompareFile, 
			XmlNamespaceManager nsmgrCompare)
		{
			bool bRetVal = true;

			try
			{
				//fetch exceptions from specified document according to namespace manager
				XmlNodeList nodeCompareProcExceptions =
					CompareFile.SelectNodes(WFCUHelpers.PrependNamespacePrefix("ProcessException"),
					nsmgrCompare);

				//if there are any exceptions to match/enter...
				if (nodeCompareProcExceptions.Count != 0)
				{
					//grab any existing exceptions from the master
					XmlNodeList nodeMasterProcExceptions =
						m_MasterFile.SelectNodes(WFCUHelpers.PrependNamespacePrefix("ProcessException"),
						m_nsmgrMaster);

					//if the master has no exceptions...
					if (nodeMasterProcExceptions.Count == 0)
					{
						//target location for first exception insertion
						XmlNode nodeProcExceptionList =
							m_MasterFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("ProcessExceptionList"),
							m_nsmgrMaster);

						//if this list does not exist
						if (nodeProcExceptionList == null)
						{
							//create and add it before any port exception lists
							XmlElement elemProcExceptionList = m_MasterFile.CreateElement(
								"ProcessExceptionList", "urn://www.solvito.net/schema/2004/WFCU");

							// The new list goes before FirewallConfig's first child, ahead of any
							// port exceptions. A missing FirewallConfig throws here, and the
							// method returns false.
							XmlNode nodeConfig =
								m_MasterFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("FirewallConfig"),
								m_nsmgrMaster);

							XmlNode nodeConfigFirstChild =
								m_MasterFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("FirewallConfig"),
								m_nsmgrMaster).FirstChild;

							nodeConfig.InsertBefore(elemProcExceptionList, nodeConfigFirstChild);
						}

						//being entry of exceptions into empty master, simply import the compare document's exceptions
						foreach (XmlNode copyNode in nodeCompareProcExceptions)
						{
							//first copy node into master document context
							XmlNode exceptionCopy = m_MasterFile.ImportNode(copyNode, true);

							//then add into appropriate list in master
							m_MasterFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("ProcessExceptionList"),
								m_nsmgrMaster).AppendChild(exceptionCopy);
						}
					}
					//otherwise proceed with match and mix procedure
					else
					{
						//go through each exception node of the compare file...
						foreach (System.Xml.XmlNode procException in nodeCompareProcExceptions)
						{
							//...extracting the pathName attribute
							System.Xml.XmlAttribute pathName =
								(System.Xml.XmlAttribute) procException.Attributes.GetNamedItem("pathName");

							//...extracting the value
							string sPath = pathName.Value;
							
							//build an xpath string according to namespace manager for master nodes
							string sMasterPath = WFCUHelpers.PrependNamespacePrefix("ProcessException") +
								string.Format("[@{0}='{1}']", "pathName", sPath);

							//query for any masters nodes matching this pathname; if no results...
							XmlNode nodeProcException =
								m_MasterFile.SelectSingleNode(sMasterPath, m_nsmgrMaster);

							// The match is on the exact pathName text, so paths differing only in
							// letter case stay as separate entries.
							if (nodeProcException == null)
							{
								//perform the insertion as described above
								XmlNode createdNode =
									m_MasterFile.ImportNode(procException, true);

								//finally append this exception into the master document 
								m_MasterFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("ProcessExceptionList"),
									m_nsmgrMaster).AppendChild(createdNode);
							}
						} 
					}
				} 
			}//Try
			catch (Exception e)
			{
				EventMgr.GlobalInstance.RecordEvent("ERR_MASTERFILE_APPS", WFCUEventType.ERROR, e);
				bRetVal = false;
			}

			return bRetVal;
		} //End Authorized Apps Nodes

		/// <summary>
		/// Same merge pattern as CompareAuthorizedAppsNodes, for PortException nodes keyed on
		/// portNumber plus portType. Returns false only when an exception was caught and logged.
		/// </summary>
		private bool ComparePorts(XmlDocument CompareFile,
			XmlNamespaceManager nsmgrCompare)
		{
			bool bRetVal = true;

			try
			{
                
				//fetch exceptions from specified document according to namespace manager
				XmlNodeList nodeCompareProcExceptions =
					CompareFile.SelectNodes(WFCUHelpers.PrependNamespacePrefix("PortException"),
					nsmgrCompare);

				//if there are any exceptions to match/enter...
				if (nodeCompareProcExceptions.Count != 0)
				{
					//grab any existing exceptions from the master
					XmlNodeList nodeMasterProcExceptions =
						m_MasterFile.SelectNodes(WFCUHelpers.PrependNamespacePrefix("PortException"),
						m_nsmgrMaster);

					//if the master has no exceptions...
					if (nodeMasterProcExceptions.Count == 0)
					{
						//target location for first exception insertion
						XmlNode nodePortExceptionList =
							m_MasterFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("PortExceptionList"),
							m_nsmgrMaster);

						//if this list does not exist
						if (nodePortExceptionList == null)
						{
							//create and add it after process exceptions
							XmlElement elemPortExceptionList = m_MasterFile.CreateElement(
								"PortExceptionList", "urn://www.solvito.net/schema/2004/WFCU");

							XmlNode nodeConfig =
								m_MasterFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("FirewallConfig"),
								m_nsmgrMaster);
							
							// This holds ProcessExceptionList despite its name. If that list is
							// absent, InsertAfter with a null reference node puts the new list at
							// the start of FirewallConfig.
							XmlNode nodeConfigFirstChild =
								m_MasterFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("ProcessExceptionList"),
								m_nsmgrMaster);

							nodeConfig.InsertAfter(elemPortExceptionList, nodeConfigFirstChild);
						}

						//being entry of exceptions into empty master, simply import the compare document's exceptions
						foreach (XmlNode copyNode in nodeCompareProcExceptions)
						{
							//first copy node into master document context
							XmlNode exceptionCopy = m_MasterFile.ImportNode(copyNode, true);

							//then add into appropriate list in master
							m_MasterFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("PortExceptionList"),
								m_nsmgrMaster).AppendChild(exceptionCopy);
						}
					}
					//otherwise proceed with match and mix procedure
					else
					{
						//go through each exception node of the compare file...
						foreach (XmlNode procException in nodeCompareProcExceptions)
						{
							//...extracting the relevant attributes
							XmlAttribute portNumber =
								(XmlAttribute) procException.Attributes.GetNamedItem("portNumber");
							// A PortException missing portNumber or portType throws at .Value. The
							// method then returns false, and nodes merged before it stay.
							XmlAttribute portType =
								(XmlAttribute) procException.Attributes.GetNamedItem("portType");

							//...extracting the values
							string sNumber = portNumber.Value;
							string sType = portType.Value;

							//build an xpath string according to namespace manager for master nodes
							string sMasterPath = WFCUHelpers.PrependNamespacePrefix("PortException") +
								string.Format("[@{0}='{1}' and @", "portNumber", sNumber) +
								"portType" + string.Format("='{0}']",	sType);

							//query for any master nodes matching this exception; if no results...
							XmlNode nodePortException =
								m_MasterFile.SelectSingleNode(sMasterPath, m_nsmgrMaster);

							if (nodePortException == null)
							{
								//perform the insertion as described above
								XmlNode createdNode =
									m_MasterFile.ImportNode(procException, true);

								//finally append this exception into the master document and continue
								m_MasterFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("PortExceptionList"),
									m_nsmgrMaster).AppendChild(createdNode);
							}
						} 
					}
				} 
			}//Try
			catch (Exception e)
			{
				EventMgr.GlobalInstance.RecordEvent("ERR_MASTERFILE_PORTS", WFCUEventType.ERROR, e);
				bRetVal = false;
			}

			return bRetVal;
} //End Compare Ports

		/// <summary>
		/// Same merge pattern for ICMPException nodes, matched on the command attribute alone.
		/// </summary>
		private bool CompareICMPSettings(XmlDocument CompareFile,
			XmlNamespaceManager nsmgrCompare)
		{
			bool bRetVal = true;

			try
			{
				//fetch exceptions from specified document according to namespace manager
				XmlNodeList nodeCompareProcExceptions =
					CompareFile.SelectNodes(WFCUHelpers.PrependNamespacePrefix("ICMPException"),
					nsmgrCompare);

				//if there are any exceptions to match/enter...
				if (nodeCompareProcExceptions.Count != 0)
				{
					//grab any existing exceptions from the master
					XmlNodeList nodeMasterProcExceptions =
						m_MasterFile.SelectNodes(WFCUHelpers.PrependNamespacePrefix("ICMPException"),
						m_nsmgrMaster);

					//if the master has no exceptions...
					if (nodeMasterProcExceptions.Count == 0)
					{
						//target location for first exception insertion
						XmlNode nodeICMPExceptionList = 
							m_MasterFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("ICMPExceptionList"),
							m_nsmgrMaster);

						//if this list does not exist
						if (nodeICMPExceptionList == null)
						{
							//create and add to the config
							XmlElement elemICMPExceptionList = m_MasterFile.CreateElement(
								"ICMPExceptionList", "urn://www.solvito.net/schema/2004/WFCU");

							XmlNode nodeConfig =
								m_MasterFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("FirewallConfig"),
								m_nsmgrMaster);

							// Unlike the other lists, the ICMP list is placed last in
							// FirewallConfig.
							nodeConfig.AppendChild(elemICMPExceptionList);
						}

						//being entry of exceptions into empty master, simply import the compare document's exceptions
						foreach (XmlNode copyNode in nodeCompareProcExceptions)
						{
							//first copy node into master document context
							XmlNode exceptionCopy = m_MasterFile.ImportNode(copyNode, true);

							//then add into appropriate list in master
							m_MasterFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("ICMPExceptionList"),
								m_nsmgrMaster).AppendChild(exceptionCopy);
						}
					}
					//otherwise proceed with match and mix procedure
					else
					{
						//go through each exception node of the compare file...
						foreach (XmlNode procException in nodeCompareProcExceptions)
						{
							//...extracting the relevant attribute
							XmlAttribute command =
								(XmlAttribute) procException.Attributes.GetNamedItem("command");

							//...extracting the values
							string sCommand = command.Value;

							//build an xpath string according to namespace manager for master nodes
							string sMasterPath = WFCUHelpers.PrependNamespacePrefix("ICMPException") +
								string.Format("[@{0}='{1}']", "command", sCommand);

							//query for any master nodes matching this exception; if no results...
							XmlNode nodePortException =
								m_MasterFile.SelectSingleNode(sMasterPath, m_nsmgrMaster);

							if (nodePortException == null)
							{
								//perform the insertion as described above
								XmlNode createdNode =
									m_MasterFile.ImportNode(procException, true);

								//finally append this exception into the master document and continue
								m_MasterFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("ICMPExceptionList"),
									m_nsmgrMaster).AppendChild(createdNode);
							}
						} 
					}
				} 
			}//Try
			catch (Exception e)
			{
				EventMgr.GlobalInstance.RecordEvent("ERR_MASTERFILE_ICMP", WFCUEventType.ERROR, e);
				bRetVal = false;
			}

			return bRetVal;
		} //End ICMP COMPARE

		/// <summary>
		/// Can only turn m_bDCOMConfig on, and only when Limits has enableAnon equal to "true" in
		/// any letter case. Returns true unless the lookup throws, so the result says the check
		/// ran, not that DCOM was found. The query uses the master's namespace manager for
		/// whichever document is passed.
		/// </summary>
		private bool CheckForDCOM(XmlDocument File, XmlNamespaceManager nsMgr)
		{
			bool bRetVal = true;
			string sDCOM = "";

			try
			{
				//build XPath query; limits node MAY contain enableAnon attribute
				string sPath = WFCUHelpers.PrependNamespacePrefix("Limits");

				//query for Limits node
				XmlNode nodeResultLimits = File.SelectSingleNode(sPath, m_nsmgrMaster);

				//if found, continue
				if (nodeResultLimits != null)
				{
					//check for existence of attribute ...
					XmlAttribute attResult =
						(XmlAttribute) nodeResultLimits.Attributes.GetNamedItem("enableAnon");

					//...if indeed exists...
					if (attResult != null)
					{
						//...set the string to its value
						sDCOM = attResult.Value;

						//TRUE value sets configuration flag
						if (sDCOM.ToUpper() == "TRUE")
							m_bDCOMConfig = true;
					}
				}
			}//Try
			catch (Exception e)
			{
				EventMgr.GlobalInstance.RecordEvent("ERR_MASTERFILE_DCOM", WFCUEventType.ERROR, e);
				bRetVal = false;
			}

			return bRetVal;
		}



        /// <summary>
        /// Returns true when an IISWebServiceConfig node exists, without reading its contents.
        /// Returns false when none exists or the lookup throws.
        /// </summary>
        private bool CheckForIISOpen(XmlDocument File, XmlNamespaceManager nsMgr)
        {
            //Assume IIS isn't open in this config, if it is everything get's reset and the for loop fires in FormFile.
            bool bRetVal = false;

            try
            {
                //build XPath query for the IIS web service configuration node
                string sPath = WFCUHelpers.PrependNamespacePrefix("IISWebServiceConfig");

                //query for IIS web service configuration node
                XmlNode nodeResultIISOPEN = File.SelectSingleNode(sPath, m_nsmgrMaster);

                //if found, continue
                if (nodeResultIISOPEN != null)
                {
                        //Issserver settings exist, something was opened in this config file, keep it.
                        m_bIISOpen = true;

                        bRetVal = true;
                }
            }//Try
            catch (Exception e)
            {
                EventMgr.GlobalInstance.RecordEvent("ERR_MASTERFILE_IISOPEN", WFCUEventType.ERROR, e);
                bRetVal = false;
            }

            return bRetVal;
        }




        /// <summary>
        /// Appends the compare file's faq:Question children of each w:*ExceptionList to the master
        /// list of the same name, with no duplicate check. Returns false only when FirewallConfig
        /// is missing. Exceptions are not caught here and reach FormFile's outer catch.
        /// </summary>
        private bool MergeQuestionableInput(XmlDocument compareDoc, XmlNamespaceManager compareNSMgr)
		{
			//assume safe
			bool bRetVal = true;
			bool bSection = true;

            //ProcessExceptions
            //PortExceptions
            //ICMPExceptions
            
            
            //Process exceptions

			XmlDocument xmlMasterDoc = compareDoc;
			// This yields "//w:ProcessExceptionList/faq:Question", which selects only direct
			// children of the list. Nodes are read from compareDoc and written only to
			// m_MasterFile.
			string sPathTo = "//{0}:{1}/{2}:{3}";

			//grab all incoming records according to namespace manager for these particular kind of nodes
			XmlNodeList nodeList =
				xmlMasterDoc.SelectNodes(string.Format(sPathTo,
				"w", "ProcessExceptionList",
				"faq", "Question"), compareNSMgr);

			//if non-null...
			if (nodeList != null)
			{
				//get the master list node
				XmlNode nodeMasterList = GetMasterListNode("ProcessExceptionList");

				//if the name space manager finds it, try it out
				bSection = null != nodeMasterList;
				// Once false, it stays false, but the later sections still run.
				bRetVal = bRetVal ? bSection : false;

				//check to see if the list was successfully created
				if (bSection)
				{
					//for each node found
					foreach (XmlNode exception in nodeList)
					{
						//copy the node into the master document context
						XmlNode nodeCopy = m_MasterFile.ImportNode(exception, true);
						
						//queue up the insertion into the master
						nodeMasterList.AppendChild(nodeCopy);
					}
				}
			}

			//PortExceptions
			XmlDocument xmlPortMasterDoc = compareDoc;
			string sPathToPort = "//{0}:{1}/{2}:{3}";

			XmlNodeList nodeListPort =
				xmlPortMasterDoc.SelectNodes(string.Format(sPathToPort,

				"w", "PortExceptionList",
				"faq", "Question"), compareNSMgr);

			if(nodeListPort != null)
			{
				XmlNode nodeMasterList = GetMasterListNode("PortExceptionList");

				bSection = null != nodeMasterList;
				bRetVal = bRetVal ? bSection : false;

				if(bSection)
				{
					foreach(XmlNode exception in nodeListPort)
					{
						XmlNode nodeCopy = m_MasterFile.ImportNode(exception, true);

						nodeMasterList.AppendChild(nodeCopy);
					}
				}
			}


			//ICMPException

			XmlDocument xmlICMPMasterDoc = compareDoc;
			string sPathToICMP = "//{0}:{1}/{2}:{3}";

			XmlNodeList nodeListICMP =
				xmlICMPMasterDoc.SelectNodes(string.Format(sPathToICMP,

				"w", "ICMPExceptionList",
				"faq", "Question"), compareNSMgr);

			if(nodeListICMP != null)
			{
				XmlNode nodeMasterList = GetMasterListNode("ICMPExceptionList");

				bSection = null != nodeMasterList;
				bRetVal = bRetVal ? bSection : false;

				if(bSection)
				{
					foreach(XmlNode exception in nodeListICMP)
					{
						XmlNode nodeCopy = m_MasterFile.ImportNode(exception, true);

						nodeMasterList.AppendChild(nodeCopy);
					}
				}
			}

			return bRetVal;
		}

		/// <summary>
		/// Returns the existing list node or creates one at the end of FirewallConfig. Returns null
		/// when FirewallConfig is missing, and that case is logged under ERR_MASTERFILE_APPS
		/// whichever list was asked for.
		/// </summary>
		private XmlNode GetMasterListNode(string ListNode)
		{
			//return list on success, null on failure


			//get the list node from the master
			XmlNode nodeMasterList = m_MasterFile.SelectSingleNode(string.Format("//{0}:{1}",
				"w", ListNode), m_nsmgrMaster);

			//...if it doesn't exist...
			if (nodeMasterList == null)
			{
				//...create/append a new one to hold the exceptions
				XmlNode nodeFirewallConfig = m_MasterFile.SelectSingleNode(string.Format("//{0}:{1}",
					"w", "FirewallConfig"), m_nsmgrMaster);

				//if this isn't valid, the master is corrupt, skip for safety
				if (nodeFirewallConfig == null)
					EventMgr.GlobalInstance.RecordEvent("ERR_MASTERFILE_APPS", WFCUEventType.ERROR, null);

				else //just create and append...
				{
					// The "w" prefix here and the empty prefix elsewhere both map to the same URI,
					// so queries match either element.
					nodeMasterList = m_MasterFile.CreateElement("w", ListNode,
											"urn://www.solvito.net/schema/2004/WFCU");
					nodeFirewallConfig.AppendChild(nodeMasterList);
				}
			}
			return nodeMasterList;
		}
	
		#endregion
	}//End Class



}
