using TorvaZa.SolviTo.EventViewer;
using System;
using System.Management;

namespace TorvaZa.SolviTo.FTActivationBoost
{
public class LogonEventArgs : EventArgs
{
    /// <summary>
    /// May be null when the session's user could not be resolved.
    /// </summary>
    private string userKey; // the user's SID, e.g. S-1-5-21-...-500
    public string UserKey
    {
        get { return userKey; }
    }

    private bool isRemoteLogon;
    public bool IsRemoteLogon
    {
        get { return isRemoteLogon; }
    }

    public LogonEventArgs(string userKey, bool isRemoteLogon)
    {
        this.userKey = userKey;
        this.isRemoteLogon = isRemoteLogon;
    }
}

/// <summary>
/// Raises LogonEvent for new interactive local or remote sessions, using WMI session creation
/// events.
/// </summary>
class LogonDetector
{
    private ManagementEventWatcher watcher;
    private ITrace tracer;

    public event EventHandler<LogonEventArgs> LogonEvent;

    public LogonDetector(ITrace tracer)
    {
        this.tracer = tracer;
    }

    public void Start()
    {
        try
        {
            watcher = null; // Reset watcher used to receive event notifications about logon sessions
            WqlEventQuery q = new WqlEventQuery();
            q.EventClassName = "__InstanceOperationEvent";
            // WMI polls for session changes every 3 seconds, so a logon can be reported up to that
            // much later.
            q.WithinInterval = new TimeSpan(0, 0, 3);
            q.Condition = @"TargetInstance ISA 'Win32_LogonSession' ";
            watcher = new ManagementEventWatcher(q);
            watcher.EventArrived += new EventArrivedEventHandler(LogonEventArrived);
            watcher.Start();

            tracer.Trace("LogonDetector started");
        }
        catch (Exception e)
        {
            tracer.Trace("LogonDetectorStart exception: {0}", e.Message);
        }
    }
    public void Stop()
    {
        // Skipped if Start failed before the watcher was created.
        if (watcher != null)
        {
            watcher.Stop();
        }
        tracer.Trace("LogonDetector stopped");
    }


    public void LogonEventArrived(object sender, EventArrivedEventArgs e)
    {
        if (LogonEvent == null)
        {
            return;
        }
        // The query matches every operation on sessions; only creations are logons, so deletions
        // and modifications are dropped.
        bool isCreatedSessionEvent = ("__InstanceCreationEvent" == e.NewEvent.ClassPath.ClassName);
        if (!isCreatedSessionEvent)
        {
            return;
        }

        // This is a valid session event - determine LogonType and UserKey
        ManagementBaseObject session = e.NewEvent.Properties["TargetInstance"].Value as ManagementBaseObject;
        if (session == null)
        {
            tracer.Trace("LogonDetector.LogonEventArrived with null session");
            return;
        }

        // The LogonId property is the important foreign key used to match users with sessions
        string logonId = session["LogonId"] as string;
        if (logonId == null)
        {
            tracer.Trace("LogonDetector.LogonEventArrived session does not contain a LogonId property");
            return;
        }

        // LogonType is often used in Windows UI to assign permissions
        uint? logonType = session["LogonType"] as uint?;
        if (!logonType.HasValue)
        {
            tracer.Trace("LogonDetector.LogonEventArrived session does not contain a LogonType property");
            return;
        }

        // We consume remote and local interactive user sessions - whether unlocking,
        // restoring after a lock, or logging on for the first time.
        // (This implementation allows any number of previously logged-in users to unlock.)
        const uint remoteInteractive = 10;
        const uint cachedRemoteInteractive = 12;
        const uint interactive = 2;
        // Only types 2 (interactive), 10 (remote interactive) and 12 (cached remote interactive)
        // pass; service, network and batch sessions are ignored.
        if (logonType != interactive && logonType != remoteInteractive && logonType != cachedRemoteInteractive)
        {
            // This is not a local or remote interactive session
            return;
        }
        bool isRemoteLogon = (logonType == remoteInteractive || logonType == cachedRemoteInteractive);

        // We've recognized an interesting and valid session event.
        // Next find the UserName and Domain for the newly created session.

        // Query for an association matching at most one username, or emtpy result
        string userKey = null;
        try
        {
            // Backslashes and quotes are escaped so the id cannot break out of the quoted WQL
            // literal.
            string escapedLogonId = logonId.Replace(@"\", @"\\").Replace("'", @"\'");
            RelatedObjectQuery myQuery = new RelatedObjectQuery(
                @"associators of {Win32_LogonSession.LogonId='" +
                escapedLogonId +
                @"'} WHERE AssocClass=Win32_LoggedOnUser Role=Dependent");


            ManagementScope cimv2Scope = new ManagementScope(@"\\.\root\cimv2");

            ManagementObjectSearcher objSearcher = new ManagementObjectSearcher(cimv2Scope, myQuery);
            ManagementObjectCollection resultsCollection = objSearcher.Get();
            // Takes the first SID; if more than one user matches, the loop breaks after the first.
            foreach (ManagementObject principalObj in resultsCollection)
            {
                userKey = principalObj["SID"] as string;
                if (resultsCollection.Count > 1)
                {
                    tracer.Trace("LogonDetector.LogonEventArrived found multiple users for a logon session; ignoring all but the first");
                    break;
                }
            }
        }
        catch (ManagementException) // ignore this expected exception, and fail-open, e.g. to give a boost
        {
        }
        catch (Exception ex) // unexpected; report and fail-open, e.g. to give a boost
        {
            tracer.Trace("LogonDetector.LogonEventArrived error finding session association: {0}", ex);
        }

        // Runs even when the lookup failed, with a null userKey, so listeners can still copy to
        // every user.
        OnLogon(userKey, isRemoteLogon);
    }

    void OnLogon(string userKey, bool isRemoteLogon)
    {
        if (LogonEvent != null)
        {
            LogonEventArgs args = new LogonEventArgs(userKey, isRemoteLogon);
            LogonEvent(this, args);
        }
    }

}
}
