using System;
using System.Collections.Generic;
using System.Security.Principal;
using TorvaZa.SolviTo.FTActivationBoost;
using TorvaZa.SolviTo.EventViewer;
using Microsoft.Win32;

namespace TorvaZa.SolviTo.FTActivationBoost
{
/// <summary>
///  Propagate library local search path information to users upon their logon.
///  Copying value stored in HKLM to appropriate HKCU keys.
/// </summary>
class PathSync
{
    private const string FLEXClientSearchPathKey = @"SOFTWARE\FLEXlm License Manager";
    private const string FLEXClientSearchPathValueName = "FLEXSVR_LICENSE_FILE";
    private ITrace tracer;
    private IUserList userList;
    private LogonDetector logonDetector;
    private object pathLock = new object();
    
    public PathSync(ITrace tracer, IUserList userList)
    {
        this.tracer = tracer;
        this.userList = userList;
    }

    /// <summary>
    /// Version major 6 or higher; on older systems Start, Stop and Propagate do nothing.
    /// </summary>
    private bool IsVistaOrHigher
    {
        get { return Environment.OSVersion.Version.Major >= 6; }
    }

    public void Start()
    {
        if (!IsVistaOrHigher)
        {
            return;
        }
        tracer.Trace("PathSync.Start");
        logonDetector = new LogonDetector(tracer);
        logonDetector.LogonEvent += new EventHandler<LogonEventArgs>(LogonEventHandler);
        logonDetector.Start();

        // Assure no log-ons happen while we're propagate deltas
        lock (pathLock)
        {
            string clientPath = ReadClientPathFromHKLM();
            PropagateClientPathToAll(clientPath);
        }
    }

    public void Stop()
    {
        if (!IsVistaOrHigher)
        {
            return;
        }
        tracer.Trace("PathSync.Stop");
        if (logonDetector != null)
        {
            logonDetector.Stop();
        }
    }

    private void LogonEventHandler(object sender, LogonEventArgs args)
    {
        // Assure no other log-ons happen while we're propagate this unique event
        lock (pathLock)
        {
            string userKey = args.UserKey;
            tracer.Trace("PathSync.LogonEventHandler received logon event for user {0}", string.IsNullOrEmpty(userKey) ? "unknown" : userKey);
            string clientPath = ReadClientPathFromHKLM();
            // A missing or empty machine value is never copied, so user values are left as they
            // are rather than cleared.
            if (string.IsNullOrEmpty(clientPath))
            {
                return;
            }
            // With no known user the value goes to every user in the list, which is wider but
            // still correct.
            if (string.IsNullOrEmpty(userKey))
            {
                // This must be an "AA program" (one of a select group of ActiveX handlers, e.g. for IE).
                // Regardless of whether SetLocalRegistrationPath is called by AA program 
                // running as 'system' or the normal user, the HKLM value will already be set, and we don't know which HKCU 
                // the AA callee's HKLM->HKCU changes are supposed to be copied to, therefore 
                // copy to all users:
                PropagateClientPathToAll(clientPath);
            }
            else
            {
                // Copy changes in normal HKLM to HKCU according to the cached userKey
                PropagateClientPathToUser(userKey, clientPath);
            }
        }
    }

    private void PropagateClientPathToUser(string userKey, string clientPath)
    {
        if (String.IsNullOrEmpty(clientPath))
        {
            return;
        }
        tracer.Trace("PathSync.PropagateClientPathToUser copying client path to user {0}", userKey);
        WriteClientPathToHKCU(userKey, clientPath);        
    }

    private void PropagateClientPathToAll(string clientPath)
    {
        if (String.IsNullOrEmpty(clientPath))
        {
            return;
        }
        List<String> userList = this.userList.All();
        foreach (string sid in userList)
        {
            PropagateClientPathToUser(sid, clientPath);
        }
    }

    public void Propagate()
    {
        if (!IsVistaOrHigher)
        {
            return;
        }

        // Assure no log-ons happen while we're copying to all users
        lock (pathLock)
        {
            string clientPath = ReadClientPathFromHKLM();
            PropagateClientPathToAll(clientPath);
        }
    }

    private string ReadClientPathFromHKLM()
    {
        try
        {
            using (RegistryKey key = Registry.LocalMachine.OpenSubKey(FLEXClientSearchPathKey, RegistryKeyPermissionCheck.ReadSubTree))
            {
                // Throws NullReferenceException if the key is missing; the catch turns that into
                // null, like a missing value.
                return key.GetValue(FLEXClientSearchPathValueName) as string;
            }
        }
        catch (Exception e)
        {
            tracer.Trace("PathSync.ReadClientPathFromHKLM error: \"{0}\"", e.Message);
            return null;
        }
    }

    private void WriteClientPathToHKCU(string userKey, string clientPath)
    {
        // Warning: could have nasty race condition if user logs off during write
        try
        {
            // The path is relative to HKEY_USERS, so userKey must be a SID whose hive is loaded;
            // otherwise the error is only logged.
            string fullKey = string.Format(@"{0}\{1}", userKey, FLEXClientSearchPathKey);
            using (RegistryKey key = Registry.Users.CreateSubKey(fullKey, RegistryKeyPermissionCheck.ReadWriteSubTree))
            {
                key.SetValue(FLEXClientSearchPathValueName, clientPath);
            }
        }
        catch (Exception e)
        {
            tracer.Trace("PathSync.WriteClientPathToHKCU error: \"{0}\"", e.Message);
        }
    }
}
}
