/*
 * Writes licensing audit events for activation retrieval, rehost, borrow and return to a
 * diagnostic log. Each public LogAudit* method picks a CoreStrings template from its input,
 * formats the message and passes it to the private LogAudit. LogAudit opens a log for the local
 * computer, stamps the item with UTC time and the user name, and writes it. The class is a
 * singleton that other code reaches through FTDiagnostics.SharedInstance. A failure while logging
 * is published through ExceptionManager and is not passed on to the caller.
 */
using System;
using System.Security.Principal;
using System.Windows.Forms;
using TorvaZa.SolviTo.ExceptionManagement;
using TorvaZa.SolviTo.FTALicParser;
using TorvaZa.SolviTo.FTAParseHelper;
using WelraRix.SolviTo.Diagnostics.PIA;

namespace TorvaZa.SolviTo.FTACore
{
    /// <summary>
    /// Provides the class for access the diagnostic log
    /// </summary>
    internal sealed class FTDiagnostics : Singleton<FTDiagnostics>
    {
        /// <summary>
        /// Has default private access, so no other class can construct it and callers use the
        /// shared instance.
        /// </summary>
        FTDiagnostics()
            : base()
        {
        }

        /// <summary>
        /// Opens a diagnostic log for this machine and provider, builds one audit item with audit
        /// severity, admin audience and message id 1, and logs it. The message arrives already
        /// formatted, so an empty argument array is passed.
        /// </summary>
        void LogAudit(string auditMsg)
        {
            try
            {
                string sNodename = System.Windows.Forms.SystemInformation.ComputerName;
                string sProvider = CoreStrings.STRING_LOG_PROVIDER;

                RNADiagnosticLogMgr mgr = null;
                IRNADiagnosticLog log2 = null;

                mgr = new RNADiagnosticLogMgrClass();
                mgr.CreateRNADiagnosticLog(sNodename, sProvider, out log2);

                string userName = SystemInformation.UserName;
                if (Environment.UserDomainName.Length > 0)
                {
                    userName = Environment.UserDomainName + "\\" + Environment.UserName;                    
                }
                int msgID = 1; // msg id for audit item should be 1
                object[] oArgs = new object[0];
                // The timestamp is converted to UTC before it is passed by reference to
                // BuildItemEx.
                DateTime d = DateTime.Now.ToUniversalTime();
                RNADiagnosticLogItem a;
                // BuildItemEx and LogThisItem are on the extended interface; if this cast gives
                // null, the next call throws and the catch block below handles it.
                IRNADiagnosticLogEx log = log2 as IRNADiagnosticLogEx;
                log.BuildItemEx(ref d, userName, RNADiagSeverity.RNADiagAudit, RNADiagAudience.RNADiagAdmin, msgID, auditMsg, ref oArgs, null, null, out a);
                log.LogThisItem(a);

                Tracer.TraceVerbose("PageComplete.LogAuditRetrieve: audit successful");
            }
            catch (Exception e)
            {
                // The failure is reported with the audit text included and is not rethrown, so a
                // logging problem does not interrupt the licensing operation that called it.
                string message = string.Format(
                    CoreStrings.FTDiagAuditFailure,
                    auditMsg);
                ExceptionManager.Publish(message, e);
            }
        }

        /// <summary>
		/// Logs an audit event to retrieve activations.
        /// </summary>
		public void LogAuditRetrieve(ActRequest req)
        {
            string sRetrievalMsg = string.Empty;
            // Only counts above one take the plural template, so 0 and 1 both use the singular
            // one. Either template receives the count, product description, serial and host id as
            // arguments 0 to 3.
            if (req.numberRequest > 1)
            {
                sRetrievalMsg = CoreStrings.FTDiagRetrievalMsgPlural;
            }
            else
            {
                sRetrievalMsg = CoreStrings.FTDiagRetrievalMsgSingular;
            }
            string msg = string.Format(
                sRetrievalMsg,
                req.numberRequest,
                req.productDesc,
                req.serial,
                req.hostid);
            LogAudit(msg);
        }

        public void LogAuditRehost(RehostInfo info)
        {
            string msg;
            // Quantity selects the template. 0 means node-locked and 1 means a single concurrent
            // seat. Any other value, negatives included, uses the plural template, which is the
            // only one that gets the quantity, as argument 5.
            if (0 == info.Quantity)
            {
                msg = string.Format(
                    CoreStrings.FTDiagRehostNodeLocked,
                    info.ProductName,
                    info.Version,
                    info.SerialNumber,
                    info.HostID);
            }
            else if (1 == info.Quantity)
            {
                msg = string.Format(
                    CoreStrings.FTDiagRehostConcurrentSingular,
                    info.ProductName,
                    info.Version,
                    info.SerialNumber,
                    info.HostID);
            }
            else
            {
                msg = string.Format(
                    CoreStrings.FTDiagRehostConcurrentPlural,
                    info.ProductName,
                    info.Version,
                    info.SerialNumber,
                    info.HostID,
                    info.Quantity.ToString());
            }
            LogAudit(msg);
        }

        public void LogAuditBorrow(FeatureInfo feature, BorrowParameters borrowParameters)
        {
            // Duration is split into whole days and the hour component. For 2 days 5 hours 30
            // minutes, TotalDays is about 2.23 and truncates to 2, and Hours is 5, so the minutes
            // are not shown.
            string borrowMsg = string.Format(
                CoreStrings.FTDiagBorrow,
                feature.FeatureName,
                feature.Version,
                feature.SerialNumber,
                Math.Truncate(borrowParameters.Duration.TotalDays),
                borrowParameters.Duration.Hours);
            LogAudit(borrowMsg);
        }

        public void LogAuditReturn(FeatureInfo feature)
        {
            // Only the feature name goes into the return message.
            string returnMsg = string.Format(
                CoreStrings.FTDiagReturn,
                feature.FeatureName);
            LogAudit(returnMsg);
        }
    }
}
