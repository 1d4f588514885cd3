using System;
using System.Xml;
using System.Linq;
using System.Security.Principal;

namespace SolviTo.WFCU
{
	// The form changes class tasks are to evaluate the revised xml control file against the current firewall settings.
	//	I.	FormFile          -Forms the control file that will be saved and implemented during the security installation.
	//	II.	ValidICMP         -Checks to see if the icmp command location node in the xml control file is valid.
	//	III.CompareAuthorizedApps-Compares the xml control file authorized application nodes to what is found in the firewall.
	//	IV. ComparePorts      -Compares the xml control file port nodes to what is found in the firewall.
	//	V.	CompareICMPSettings-Compares the xml control file icmp command location nodes to what is found in the firewall.
	//	VI.	ChangesExist      -Checks whether changes or questionable input remain in the control file.
	public class FormChangesFile
	{
		private XmlDocument           m_MasterFile;						//Reference to master control file
		private XmlDocument           m_ChangesFile;				    //Reference to changes file
		  
		private XmlNamespaceManager   m_nsmgrMaster;						//Xml name space manager for Master
		private XmlNamespaceManager   m_nsmgrChanges;						//Xml name space manager for changes

		private FWWrapper             m_FWWrapper;					    //Firewall access class

		private bool			      m_bChangesExist;					//Whether the control file has changes
		private bool                  m_bQuestionableInput=false;       //Whether the file has a list without commands to perform

        public FormChangesFile(XmlDocument MasterFile)
		{
			m_MasterFile   = MasterFile;
			// The changes file is the same XmlDocument object as the master, not a copy. Every
			// node removed from the changes file is therefore also gone from the master, and
			// ChangesExist later reads the pruned master.
			m_ChangesFile  = MasterFile;
			m_FWWrapper    = FWWrapper.GlobalInstance;
		}

		public XmlDocument ChangesFile
		{
			get{return(m_ChangesFile); }
		}

		public bool bChangesExist
		{
			get{return(m_bChangesExist); }
		}

        public bool bQuestionableInput
        {
            get{return(m_bQuestionableInput);}
        }

		//This method handles the xml manipulation to the firewall control file.
		public bool FormFile()
		{
			bool bSuccess          = true;
			// Each comparison returns true on success; any false makes FormFile return false.
			bool bAuthAppsErrors   = true;			//Assumption is nothing went wrong
			bool bPortsErrors      = true;			//Assumption is nothing went wrong
			bool bICMPSettingsErrors=true;			//Assumption is nothing went wrong

			try
			{
				m_nsmgrMaster  = new XmlNamespaceManager(m_MasterFile.NameTable);	 
                // Both managers bind the same prefix, and both build on the same name table
                // because the two documents are one object.
                m_nsmgrMaster.AddNamespace("w", "urn://www.solvito.net/schema/2004/WFCU");

				m_nsmgrChanges = new XmlNamespaceManager(m_ChangesFile.NameTable);       
				m_nsmgrChanges.AddNamespace("w", "urn://www.solvito.net/schema/2004/WFCU");

				//Examine changes file for applications that could be modified,bAuthAppsErrors will contain the success status of the method call
				bAuthAppsErrors = CompareAuthorizedApps();
				//Examine changes file for port numbers that could be modified, bPortsErrors will contain the success status of the method call
                bPortsErrors = ComparePorts();
                //examine changes file for icmp settings that could be changed or not.
                bICMPSettingsErrors = CompareICMPSettings();

				//Ensure that the method calls were successfull
				if(!bAuthAppsErrors || !bPortsErrors || !bICMPSettingsErrors)
					bSuccess = false;
			}
			catch(Exception ee)
			{
				// An unexpected error is logged and reported as failure, but the save and the
				// ChangesExist check below still run.
				EventMgr.GlobalInstance.RecordEvent("ERR_CHANGESFILE", WFCUEventType.ERROR, ee);
				bSuccess = false;
			}

			// The result file is written even when a comparison failed, so it reflects whatever
			// pruning took place before the failure.
			if(m_ChangesFile != null)
				WFCUHelpers.SaveToFile(m_ChangesFile, "WFCUResultChangesControlFile.xml");

			// Runs after the save whether or not the comparisons succeeded. Within this object it
			// only ever sets its two flags to true, never back to false.
			ChangesExist();	//sets m_bChangesExist
			return(bSuccess);
		}

		//Actual modification of authorized application nodes in the control file
		private bool CompareAuthorizedApps()
		{
			//Verify that possible authcalss type match exist in the local computer
			XmlNodeList authNodeList;		
			bool bSuccess = true;			//Success
            string authApp = "";			//Ensure a value is there just in case the app was not identified to build exception
            try
			{
				//Focus on all App authcalss nodes in the master file
				authNodeList = m_MasterFile.SelectNodes(WFCUHelpers.PrependNamespacePrefix("ProcessException"), m_nsmgrMaster);
				//If there are any nodes to consider
				if(authNodeList.Count != 0)		
				{
					foreach(XmlNode xmlNode in authNodeList.Cast<XmlNode>().ToList())
					{
						//Obtain whats in the pathname attribute of the XML node
						authApp = xmlNode.Attributes.GetNamedItem("pathName").Value;

                        // On a 64bit OS, OPCEnum.exe lives in SysWOW64 instead of system32
                        if (Wow64RedirectionHelper.Is64BitOS() && authApp.Contains("OPCEnum.exe"))
                        {
                           // Replace is case-sensitive, so only the exact lowercase "system32" in
                           // the path is redirected.
                           authApp = authApp.Replace("system32", "SysWOW64");
                        }
                        

						//name, pass it into this method to see if WFCU can configure it.
                        NetFwPublicTypeLib.INetFwAuthorizedApplication appClass;
						// A null result means the application is not yet authorised, so its node
						// stays in the changes file.
						appClass = m_FWWrapper.GetAuthorizedApp(authApp);

						//If the class was found then check the state
						if(null != appClass)
						{
							//Since the app achires was already there, check to see if its enabled or not
							if(appClass.Enabled)
							{
								//Since the app exists and enable yet again by FT Client let me just eliminate the needed for the system
								//to configure it.  So get rid of node in the changes file.
								XmlNode commandsNode = m_ChangesFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("ProcessExceptionList"), m_nsmgrChanges);
								// Removes the master node from the list element. This works
								// because both names refer to the same document, and RemoveChild
								// throws if the node is not a direct child of that list.
								commandsNode.RemoveChild(xmlNode);
							}
						}
					}		
				}
			}
			catch(Exception ff)
			{
				// Any failure stops the scan of the remaining application nodes. The last path
				// read is logged so the failing entry can be identified.
				EventMgr.GlobalInstance.RecordEvent("ERR_FW_GETAPP", WFCUEventType.ERROR, authApp, ff);

				bSuccess = false;
			}
			return(bSuccess);
		}

		//Actual modification of port nodes in the control file
        private bool ComparePorts()			
        {
			XmlNodeList portNodeList;
			
			bool bSuccess = true;
			string portNum = "";	//Ensure a default value is there just in case the app was not identified to build exception
			string portType= "";	//Ensure a default value is there just in case the app was not identified to build exception
            try
            {
				//Focus on all App Port nodes in the master file
				portNodeList = m_MasterFile.SelectNodes(WFCUHelpers.PrependNamespacePrefix("PortException"), m_nsmgrMaster);
				//If there are any nodes to consider
				if(portNodeList.Count != 0)			
				{
					int iPortNumber;
					NetFwPublicTypeLib.NET_FW_IP_PROTOCOL_ protocol;

					//Loop thru them obtaining attributes and verify
					//That possible port number and type match exist in the local computer
					foreach(XmlNode xmlNode in portNodeList.Cast<XmlNode>().ToList())
					{
						//Obtain whats in the portNumber and portProtocols attribute of the XML node
						portNum = xmlNode.Attributes.GetNamedItem("portNumber").Value;
						portType = xmlNode.Attributes.GetNamedItem("portType").Value;

						//Convert the string into a int32.  
						iPortNumber = System.Convert.ToInt32(portNum);															
				
						//Obtain the type of protocol as defined in the NetFwPublicTypeLib
						protocol = NetFwPublicTypeLib.NET_FW_IP_PROTOCOL_.NET_FW_IP_PROTOCOL_TCP;
						// Only the exact string "UDP" selects UDP; any other value, including
						// lowercase "udp", is treated as TCP.
						if(portType == "UDP")
						{
							protocol = NetFwPublicTypeLib.NET_FW_IP_PROTOCOL_.NET_FW_IP_PROTOCOL_UDP;
						}

                        //name, pass it into this method to see if WFCU can configure it.
                        NetFwPublicTypeLib.INetFwOpenPort port;
						// Null means the port pair is not open, so its node stays and will be
						// configured.
						port = m_FWWrapper.GetOpenPort(iPortNumber, protocol);

						//If the port was foundthen check the state 
						if(null != port)
						{
							//Since the port pair was already there, check to see if its enabled or not
							//If enabled then get rid of it from the change file since its already "programmed"
							if(port.Enabled)
							{
								//Since the port already exists and enable yet again by FT Client let me just 
								//eliminate the needed for the system to configure it.  
								//So get rid of node in the changes file.
								XmlNode commandsNode = m_ChangesFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("PortExceptionList"), m_nsmgrChanges);
								commandsNode.RemoveChild(xmlNode);
							}
						}
					}		
				}
		    }
            catch(Exception ff)
			{
				EventMgr.GlobalInstance.RecordEvent("ERR_FW_GETPORT", WFCUEventType.ERROR, portNum, portType, ff);
				bSuccess = false;
			}
            return (bSuccess);
        }

		//Actual modification of icmp command locations in the control file
		//NOTE:  ICMP command locations are not a standard port available.
		//		 The settings for these command locations are the firewall's ICMP settings such as
		//		 Echo,	SourceQuench, Redirect, etc.
		private bool CompareICMPSettings()
		{
			XmlNodeList icmpNodeList;
			bool bSuccess = true;
			string icmpCommand=""; //Ensure a default value is there just in case the app was not identified to build exception
			try
			{
				//Focus on all IMCP nodes in the master file
				icmpNodeList = m_MasterFile.SelectNodes(WFCUHelpers.PrependNamespacePrefix("ICMPException"), m_nsmgrMaster);
				//if there are nodes, if there are then step thru each one
				if(icmpNodeList.Count != 0)
				{
					//Step thru the list of ICMP local node command
					foreach(XmlNode xmlNode in icmpNodeList.Cast<XmlNode>().ToList())
					{
						//Obtain whats in the  icmpCommand attribute  of the IMCP node
						icmpCommand = xmlNode.Attributes.GetNamedItem("command").Value;

						//Verify that its a valid ICMP command before making either local call to read inbound or outbound settings
						if(!ValidICMP(icmpCommand))
							bSuccess = false;
						else if(m_FWWrapper.GetICMPCommandSetting(icmpCommand))
						{
							//Since the setting is already enabled, there is no need for the system
							//to configure it.  So get rid of node in the changes file.
							XmlNode commandsNode = m_ChangesFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("ICMPExceptionList"), m_nsmgrChanges);
							commandsNode.RemoveChild(xmlNode);
						}
					}		
				}
			}
			catch(Exception ff)
			{
				EventMgr.GlobalInstance.RecordEvent("ERR_FW_GETICMP", WFCUEventType.ERROR, icmpCommand, ff);
				bSuccess = false;
			}
			return(bSuccess);
		}

		//This method confirms that the Icmp command is valid 
		//recognizing that there are only 10 commands to validate. If an invalid command 
		//is encountered then
		//(1) Logging the event to our local system
		//(2)Making the method return false
		private bool ValidICMP(string sICMPCommand)
		{
			bool bSuccess = false;
			if(sICMPCommand == "Echo")
			{
				bSuccess = true;
			}
			else if(sICMPCommand == "SourceQuench")
			{
				bSuccess = true;
			}
			else if(sICMPCommand == "Redirect")
			{
				bSuccess = true;
			}
			else if(sICMPCommand == "DestinationUnreachable")
			{
				bSuccess = true;
			}
			else if(sICMPCommand == "RouterRequest")
			{
				bSuccess = true;
			}
			else if(sICMPCommand == "Time Exceeded")
			{
				bSuccess = true;
			}
			else if(sICMPCommand == "ParameterProblem")
			{
				bSuccess = true;
			}
			else if(sICMPCommand == "MaskRequest")
			{
				bSuccess = true;
			}
			else if(sICMPCommand == "TimestampRequest")
			{
				bSuccess = true;
			}
			else if(sICMPCommand== "PacketToBig")
			{
				bSuccess = true;
			}
			if(!bSuccess)
				EventMgr.GlobalInstance.RecordEvent("ERR_INVALIDICMP", WFCUEventType.ERROR, sICMPCommand);
			return(bSuccess);
		}

		//Check the changes xml document for pending changes to the system
		//sets m_bChangesExist if the change control file has anything in the
		//list of open ports, authorized applications or icmp settings
		private void ChangesExist()
		{
            // These two arrays are parallel. Index i pairs each list element with the command
            // element it should contain, so both arrays must keep the same order.
            string[] xmlNodes = new[] { WFCUHelpers.PrependNamespacePrefix("ProcessExceptionList"), WFCUHelpers.PrependNamespacePrefix("PortExceptionList"), WFCUHelpers.PrependNamespacePrefix("ICMPExceptionList") };
            string[] commandNodes = new[] { WFCUHelpers.PrependNamespacePrefix("ProcessException"), WFCUHelpers.PrependNamespacePrefix("PortException"), WFCUHelpers.PrependNamespacePrefix("ICMPException") };

            for (int i = 0; i < xmlNodes.Length; i++)
            {
                // find the eg /FirewallConfig/PortExceptionList node for processing
                XmlNode xmlNode = m_MasterFile.SelectSingleNode(xmlNodes[i], m_nsmgrMaster);
                if(null != xmlNode)
                {		
         		// if there are no child nodes the remove the xml node
        			if(!xmlNode.HasChildNodes)
        			{
                        // The empty list is removed from the root element. Because the documents
                        // are shared, the master loses it too.
                        XmlNode portNode = m_ChangesFile.SelectSingleNode(WFCUHelpers.PrependNamespacePrefix("FirewallConfig"), m_nsmgrChanges);
        				portNode.RemoveChild(xmlNode);
        			}
        			else
        			{
                        // find the eg /FirewallConfig/PortExceptionList/PortException node for processing
                        if(null != xmlNode.SelectSingleNode(commandNodes[i], m_nsmgrMaster))
        				{
        					// set flag in old style as changes exist
        					m_bChangesExist = true;					
        				}
        				else
        				{
        					// set flag in old style as potential questionable input exist
        					m_bQuestionableInput = true;
        				}
        			}
                }
            }
		}
	}
}
