using System;
using System.Xml;
using System.IO;
using NetFwPublicTypeLib;

namespace SolviTo.WFCU
{
    /// <summary>
    /// WFCU.exe takes a ProcessConfig xml document that contains the list of changes to be applied 
    /// to the firewall - Authorized apps to add, ports to open, etc... This class 
    /// processes the document and makes those changes.
    /// </summary>
public class ApplyChangesToFirewall
{
    #region Attributes

    private XmlDocument m_ChangesFile;
    private XmlNamespaceManager m_nsMgr;
    FWWrapper m_FWWrapper;

    #endregion

    #region Constructor
    /// <summary>
    /// Constructor for the ApplyChangesToFirewall Class
    /// 
    /// Sets the changes document
    /// </summary>
    /// <param name="ChangesFile">Document holding the changes to apply</param>
    public ApplyChangesToFirewall(XmlDocument ChangesFile)
    {
        m_ChangesFile = ChangesFile;

        //Get an instance of the FW Wrapper
        m_FWWrapper = FWWrapper.GlobalInstance;

        //Create Namespace Manager and add the default Namespace
        //This will be necessary any time we try to extract an element
        m_nsMgr = new XmlNamespaceManager(ChangesFile.NameTable);
        // Every XPath query in this class uses the "w" prefix, so this URI must match the
        // namespace of the changes document or no nodes are found.
        m_nsMgr.AddNamespace("w", "urn://www.solvito.net/schema/2004/WFCU");
    }
    #endregion

    /// <summary>
    /// Applies the changes in the document that was passed to 
    /// the constructor of this class.
    /// </summary>
    /// <returns>false if any of the changes failed</returns>
    public bool ApplyChanges()
    {
        // Each section runs even if an earlier one fails, so one bad category never blocks the
        // others.
        bool bStatus = true;
        bool bAppStatus = true;
        bool bPortStatus = true;
        bool bICMPStatus = true;

        //Authorized Apps
        bAppStatus = ApplyAuthorizedApps();

        //Open Ports
        bPortStatus = ApplyPorts();

        //ICMP Settings
        bICMPStatus = ApplyICMPSettings();

        //Combine the results. bStatus will be false if 
        // one of the sub functions returned false
        bStatus = (true == bAppStatus && true == bPortStatus && true == bICMPStatus);
        return bStatus;
    }



    #region Private Methods

    /// <summary>
    /// Adds the authorized applications listed in the document
    /// </summary>
    /// <returns></returns>
    private bool ApplyAuthorizedApps()
    {
        const string AUDIT_RESOURCE_STRING_FILENAME = "AuditStrings";

        bool bStatus = true;
        bool bAnySuccess = false;
        bool bActionSuccess = false;
        XmlNodeList oAppList = null;
        string szPathName = "";
        string szFileName = "";
        string szLogMsg = "";

        // Find all the AuthorizedApplication nodes ... 
        //
        oAppList = m_ChangesFile.SelectNodes(WFCUHelpers.PrependNamespacePrefix("ProcessException"), m_nsMgr);

        if (0 != oAppList.Count)
        {
            szLogMsg = WFCUHelpers.GetStringFromResourceID("AuthApps", AUDIT_RESOURCE_STRING_FILENAME);

            int iCounter = 1;

            foreach (XmlNode currNode in oAppList)
            {
                bActionSuccess = true;
                // A missing pathName attribute throws here, outside the try, which aborts the
                // whole loop instead of logging one item.
                szPathName = currNode.Attributes.GetNamedItem("pathName").Value;

                FileInfo f = new FileInfo(szPathName);
                szFileName = f.Name;  // f.Name gets only the File name instead of full path
                try
                {
                    // Only paths containing inetinfo.exe get redirection turned off around the
                    // call; every other program is registered with redirection left on.
                    if(Wow64RedirectionHelper.Is64BitOS() && szPathName.Contains("inetinfo.exe"))
                    { 
                        // We are calling disable wow64 redirection as we need to add firewall rule 
                        // for 64-bit executable from 32-bit process 
                        IntPtr pWow64Ptr = new IntPtr();
                        Wow64RedirectionHelper.Wow64DisableWow64FsRedirection(ref pWow64Ptr);

                        m_FWWrapper.AddAuthorizedApp(f.Name,
                                                     szPathName,
                                                     true,
                                                     NET_FW_SCOPE_.NET_FW_SCOPE_ALL);

                        // Skipped if AddAuthorizedApp throws, so redirection stays off for this
                        // thread for the rest of the run.
                        Wow64RedirectionHelper.Wow64RevertWow64FsRedirection(pWow64Ptr);
                    }
                    else
                        m_FWWrapper.AddAuthorizedApp(f.Name,
                           szPathName,
                           true,
                           NET_FW_SCOPE_.NET_FW_SCOPE_ALL);
                }
                catch (Exception ex)
                {
                    System.Diagnostics.Trace.WriteLine("Exception: {0}", ex.ToString());

            // We need to continue and add the other Authorized Applications
            EventMgr.GlobalInstance.RecordEvent("ERR_FW_ADDAPP", WFCUEventType.WFCU_EVENT_ERROR,
               szFileName, szPathName);
                    bActionSuccess = false;
                    bStatus = false;
                }
                finally
                {
                    // Runs after both success and the catch; only successful items are appended to
                    // the audit string and advance iCounter.
                    if (true == bActionSuccess)
                    {
                        bAnySuccess = true;

                        //Build up the Log table string
                        szLogMsg = szLogMsg + szPathName;

                        // The separator test compares against the total node count, not the number
                        // of successes, so a failed last item leaves a trailing ", " in the audit
                        // text.
                        if (iCounter < oAppList.Count)
                            szLogMsg = szLogMsg + ", ";

                        iCounter++;
                    }
                }//end finally
            }
        }

        // The audit entry is written only when at least one item succeeded, so an empty section
        // logs nothing.
        if (true == bAnySuccess)
            EventMgr.GlobalInstance.LogAudit(szLogMsg);

        return bStatus;
    }

    private bool ApplyPorts()
    {
        const string AUDIT_RESOURCE_STRING_FILENAME = "AuditStrings";

        bool bStatus = true;
        bool bAnySuccess = false;
        bool bActionSuccess = false;
        XmlNodeList oPortList = null;
        string szPortValue = "";
        string szPortType = "";
        string szLogMsg = "";
        string szAppName = "";

        // Find all the PortException nodes
        //
        oPortList = m_ChangesFile.SelectNodes(WFCUHelpers.PrependNamespacePrefix("PortException"), m_nsMgr);

        if (0 != oPortList.Count)
        {
            szLogMsg = WFCUHelpers.GetStringFromResourceID("AuthPorts", AUDIT_RESOURCE_STRING_FILENAME);

            int iCounter = 1;

            foreach (XmlNode currNode in oPortList)
            {
                bActionSuccess = true;

                szPortValue = currNode.Attributes.GetNamedItem("portNumber").Value;
                szPortType = currNode.Attributes.GetNamedItem("portType").Value;

                // Used both as the rule name for new ports and as the text written to the audit
                // log and error events.
                szAppName = "Port " + szPortValue + " " + szPortType;

                // Conversion happens outside the try, so a non-numeric portNumber aborts the
                // remaining ports.
                int iPortNumber = Convert.ToInt32(szPortValue);
                NET_FW_IP_PROTOCOL_ protocol = NET_FW_IP_PROTOCOL_.NET_FW_IP_PROTOCOL_TCP;
                // Any portType other than exactly "UDP" (case-sensitive) is treated as TCP.
                if (szPortType == "UDP")
                    protocol = NET_FW_IP_PROTOCOL_.NET_FW_IP_PROTOCOL_UDP;

                try
                {
                    // Find existing rule
                    INetFwOpenPort openPort = null;
                    // An existing rule for the same port and protocol is re-enabled rather than
                    // duplicated, whatever name it has.
                    openPort = m_FWWrapper.GetOpenPort(iPortNumber, protocol);

                    // If exist, ensure it is enabled
                    if (openPort != null)
                        openPort.Enabled = true;
                    // Otherwise, add
                    else
                        m_FWWrapper.AddPort(true, false, szAppName, iPortNumber, protocol);

                }
                catch (UnauthorizedAccessException ownerEx)
                {
                    System.Diagnostics.Trace.WriteLine("Exception: {0}", ownerEx.ToString());
                    EventMgr.GlobalInstance.RecordEvent("ERR_FW_ADDPORT_ACCESS",
                        WFCUEventType.WFCU_EVENT_ERROR, szAppName, szPortValue, szPortType);
                    bActionSuccess = false;
                    bStatus = false;
                }
                catch (Exception ex)
                {
                    // We need to continue and add the other Ports etc...
                    EventMgr.GlobalInstance.RecordEvent("ERR_FW_ADDPORT", WFCUEventType.WFCU_EVENT_ERROR, 
                        szAppName, szPortValue, szPortType, ex);
                    bActionSuccess = false;
                    bStatus = false;
                }
                finally
                {
                    if (true == bActionSuccess)
                    {
                        bAnySuccess = true;

                        //Build up the Log table string
                        szLogMsg = szLogMsg + szAppName;

                        if (iCounter < oPortList.Count)
                            szLogMsg = szLogMsg + ", ";

                        iCounter++;
                    }
                }
            }
        }

        if (true == bAnySuccess)
            EventMgr.GlobalInstance.LogAudit(szLogMsg);

        return bStatus;
    }

    private bool ApplyICMPSettings()
    {
        const string AUDIT_RESOURCE_STRING_FILENAME = "AuditStrings";

        bool bStatus = true;
        bool bAnySuccess = false;
        bool bActionSuccess = false;
        XmlNodeList oICMPList = null;
        string szCommandValue = "";
        string szLogMsg = "";

        // Find all the ICMPException nodes
        //
        oICMPList = m_ChangesFile.SelectNodes(WFCUHelpers.PrependNamespacePrefix("ICMPException"), m_nsMgr);

        if (0 != oICMPList.Count)
        {
            szLogMsg = WFCUHelpers.GetStringFromResourceID("AuthICMP", AUDIT_RESOURCE_STRING_FILENAME);

            int iCounter = 1;

            foreach (XmlNode currNode in oICMPList)
            {
                bActionSuccess = true;

                szCommandValue = currNode.Attributes.GetNamedItem("command").Value;

                try
                {
                    m_FWWrapper.SetICMPCommandSetting(szCommandValue, true);

                }
                catch (Exception ex)
                {
                    // We need to continue and apply the other ICMP settings
                    EventMgr.GlobalInstance.RecordEvent("ERR_FW_ADDICMP", WFCUEventType.WFCU_EVENT_ERROR, szCommandValue,ex);
                    bActionSuccess = false;
                    bStatus = false;
                }
                finally
                {
                    try
                    {
                        // Reading the setting back confirms the change took effect even when the
                        // setter did not throw; errors from this check are swallowed and leave the
                        // earlier outcome in place.
                        if (m_FWWrapper.GetICMPCommandSetting(szCommandValue) == false)
                        {
                            bActionSuccess = false;
                            bStatus = false;
                            EventMgr.GlobalInstance.RecordEvent("ERR_FW_ADDICMPTRUE", WFCUEventType.WFCU_EVENT_ERROR, szCommandValue);
                        }

                    }
                    catch(Exception) {}
                    
                    if (true == bActionSuccess)
                    {
                        bAnySuccess = true;

                        //Build up the Log table string
                        szLogMsg = szLogMsg + szCommandValue;

                        if (iCounter < oICMPList.Count)
                            szLogMsg = szLogMsg + ", ";

                        iCounter++;
                    }
                }
            }
        }

        if (true == bAnySuccess)
            EventMgr.GlobalInstance.LogAudit(szLogMsg);

        return bStatus;
    }

    #endregion

}
}
