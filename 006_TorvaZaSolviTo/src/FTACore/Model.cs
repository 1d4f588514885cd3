using System;
using System.IO;
using System.Text;
using System.Threading;
using System.Reflection;
using System.Diagnostics;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;
using TorvaZa.SolviTo.FTACommon;
using TorvaZa.SolviTo.ExceptionManagement;
using TorvaZa.SolviTo.FTActivationBoostClient;
using TorvaZa.SolviTo.FLEXAdapter;

namespace TorvaZa.SolviTo.FTACore
{
    /// <summary>
    /// Primary class for the Model of a Tool component in the Model-View-Presenter pattern.  It provides
    /// access to the activation middleware.
    /// </summary>
    public class Model : IToolModel, IScriptModel
    {
        // The IAdapter member provides access to the copy of FLEXnet embedded in the activation middleware.
        // In a unit test the user can inject a replacement for the embedded FLEXnet.
        private IAdapter adapter = null;

        // The ActivationBoostClient member provides access to functions of the activation boost that 
        // need to be run under user privileges rather than the user logon account privileges.
        private ActivationBoostClient booster = null;

        // Public key of the executing assembly.  It'll be used to ensure only an assembly signed with
        // the same key may call certain methods.
        static private byte[] myPublicKey = null;

        // Prevent repeated searchpath writes at maximum this many milliseconds apart.
        private const int MaxSearchPathWriteInterval = 2000;

        // Addresses of the activation web service.
        private const string URL_MAIN_WS = "https://licensing-main.example/v01/LicensingWebService.asmx";
        private const string URL_BACKUP_WS = "https://licensing-backup.example/v01/LicensingWebService.asmx";
        private const string URL_FAKE_WS = "https://licensing-fake.example/v01/LicensingWebService.asmx";
        private const string URL_QA_WS = "https://licensing-qa.example/v01/LicensingWebService.asmx";

        // Most recently read searchpath
        private PathList searchPathCache = null;
        private object searchPathCacheLock = new object();

        // Most recently requested searchpath to write
        private PathList searchPathToWrite = null;
        private object searchPathToWriteLock = new object();

        // A timer for executing a write of the searchpath to the Machine's SolviTo Directory.
        private Timer searchPathTimer = null;

        /// <summary>
        /// Checks that the calling assembly carries exactly the same public key as this one, byte
        /// for byte. If this assembly has no public key, no check is made at all and every caller
        /// is accepted.
        /// </summary>
        internal static void VerifyCaller(Assembly caller)
        {
            // Obtain the current assembly's public key.
            if (myPublicKey == null)
            {
                // The key is read once and kept in a static field, so later calls skip the
                // reflection lookup.
                myPublicKey = Assembly.GetExecutingAssembly().GetName().GetPublicKey();
                if (myPublicKey == null)
                    return;
            }

            // Obtain the caller assembly's public key
            byte[] assemblyBlob = caller.GetName().GetPublicKey();

            // Disallow an assembly that has no public key.
            if (assemblyBlob == null)
                throw new UnauthorizedAccessException();

            // Disallow an assembly that has a public key of wrong length.
            if (assemblyBlob.Length != myPublicKey.Length)
                throw new UnauthorizedAccessException();

            // Disallow an assembly with public key that doesn't match the current assembly
            for (int i = 0; i < myPublicKey.Length; i++)
            {
                // The lengths are already known to be equal here, so indexing assemblyBlob by
                // myPublicKey's length cannot run past its end.
                if (myPublicKey[i] != assemblyBlob[i])
                    throw new UnauthorizedAccessException();
            }
        }   // End of VerifyCaller.

        /// <summary>
        /// Constructs a Model instance that uses the embedded, already-tested, FLEXnet.
        /// Only assemblies signed with the same key as this assembly may call it.
        /// </summary>
        public Model() : this(new AdapterFLEXnet())
        {
            // The chained constructor has already run at this point, so adapter and booster both
            // exist before the caller is checked and the events are wired. GetCallingAssembly is
            // read here, inside the public constructor, so that it names the outside caller rather
            // than this assembly.
            VerifyCaller(Assembly.GetCallingAssembly());

            // The adapter's events are forwarded through this Model's own events, and the Model is
            // passed as sender. Subscribers therefore never see the adapter itself.
            this.adapter.RefreshFeatureListBegin += OnRefreshFeatureListBegin;
            this.adapter.RefreshFeatureListProgressChanged += OnRefreshFeatureListChanged;
            this.adapter.RefreshFeatureListCompleted += OnRefreshFeatureListCompleted;
            this.adapter.RefreshBorrowListCompleted += OnRefreshBorrowListCompleted;

            // The helper service announces searchpath changes under the "searchpathupdated" name.
            // OnSearchPathChanged then drops the cached searchpath and notifies subscribers.
            this.booster.BroadcastAddObserver(OnSearchPathChanged, "searchpathupdated");
        }   // End of public Model().

        /// <summary>
        /// Prepares the Model for cleanup actions by removing itself as observer, etc.
        /// </summary>
        public void Shutdown()
        {
            // The observer is removed before the broadcast channel is shut down.
            this.booster.BroadcastRemoveObserver(this);
            ActivationBoostClient.BroadcastShutdown();
        }   // End of Shutdown

        /// <summary>
        /// Leaves the adapter events and the broadcast observer unwired. Only the public
        /// constructor hooks them up.
        /// </summary>
        internal Model(IAdapter adapter)
        {
            this.booster = new ActivationBoostClient();

            // This constructor allows a substitute, unproved FLEXnet to be injected.  ***MUST*** be internal!
            this.adapter = adapter;
        }   // End of Model.
        #region Get component and runtime environment version (of FTALicense and support tools); used in GUI


        /// <summary>
        /// Returns the version of the dll entity that root.Controller belongs to, and other version strings.
        /// </summary>
        public string FTACoreVersion
        {
            get
            {
                string defaultVersion = "?";

                try
                {
                    // return the current assembly version
                    return Assembly.GetExecutingAssembly().GetName().Version.ToString();
                }
                catch
                {
                    return defaultVersion;
                }
            }
        }   // End of FTACoreVersion
        #endregion


        /// <summary>
        /// Returns the version of FTAboost
        /// </summary>
        public string FTABoostVersion
        {
            get { return this.adapter.FTABoostVersion; }
        }   // End of FTABoostVersion


        /// <summary>
        /// Returns the current FLEXnet Publisher version.
        /// </summary>
        public string FLEXnetVersion
        {
            get { return this.adapter.FLEXnetVersion; }
        }   // End of FLEXnetVersion


        /// Returns the name of the local machine's "Local Activation files" folder.
        /// Ambiguity: The typed output is not clear as to what the value would be on a non-English OS.
        public string LocalActivationFolder
        {
            get { return PathElementLocal.Default; }
        }   // End of LocalActivationFolder.

        private EventHandler<EventArgs> searchPathChangedHandlers;
        public event EventHandler<EventArgs> SearchPathChanged
        {
            // Synchronized accessors lock on this instance, so concurrent subscribe and
            // unsubscribe calls cannot lose a handler.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { this.searchPathChangedHandlers += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { this.searchPathChangedHandlers -= value; }
        }   // End of Property SearchPathChanged.

        /// <summary>
        /// Receives notice that the searchpath has been updated.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnSearchPathChanged(object sender, EventArgs e)
        {
            // The cache is cleared under its lock, so the next GetSearchPathCopy fetches a fresh
            // list from the helper service.
            lock (this.searchPathCacheLock)
            {
                // Make sure searchpath will be re-read the next time it's read.
                this.searchPathCache = null;
            }

            if (this.searchPathChangedHandlers != null)
                searchPathChangedHandlers(this, e);
        }   // End of OnSearchPathChanged.

        /// <summary>
        /// Gets a copy of the search path.
        /// </summary>
        /// <returns>A PathList that is a copy of the Default PathList.</returns>
        public PathList GetSearchPathCopy()
        {
            // Every read and every rebuild of the cache happens under searchPathCacheLock, taken
            // after searchPathToWriteLock as the writer takes them. Callers always get a clone,
            // never the cached list itself.
            lock (this.searchPathToWriteLock)
            lock (this.searchPathCacheLock)
            {
                if (this.searchPathCache == null)
                {
                    // Fetch a fresh version.
                    this.searchPathCache = booster.ReadSearchPath();

                    // When the fetched list has no local default element, one is appended and the
                    // result is written back to the machine.
                    if (!this.searchPathCache.Exists(delegate(PathElement element)
                    {
                        return element.IsLocalDefault;
                    }
                        ))
                    {
                        // See whether the machine default includes a local activation folder.
                        // Need to regenerate the searchpath.  By adding a helper "PathElementLocal.Local", we'll
                        // cause the PathElementLocal to be regenerated in its correct default locale.
                        PathElement element = new PathElementLocal(PathElementLocal.Default, "", true);
                        this.searchPathCache.Add(element);
                        WriteSearchPath(this.searchPathCache);
                    }
                }
                // return a copy of it (because the "searchPathCache" object will be modified by callers.)
                // A write just made clears the cache; the helper's list is read again then.
                return (this.searchPathCache ?? (this.searchPathCache = booster.ReadSearchPath())).Clone();
            }
        }   // End of GetSearchPathCopy

        /// <summary>
        /// Regenerates the PathList that was most recently given to WriteSearchPath, and tries again to write it.
        /// </summary>
        /// <param name="stateInfo"></param>
        private void UnmeteredWriteSearchPath(object stateInfo)
        {
            // Takes searchPathToWriteLock first and then searchPathCacheLock. Both locks are
            // Monitor based and reentrant, so a thread that already holds either one can still
            // enter.
            try
            {
                lock (this.searchPathToWriteLock)
                {
                    lock (this.searchPathCacheLock)
                    {
                        // Whatever list was stored last is the one written. After a successful
                        // write the cache is cleared, so the next read reflects what the helper
                        // service actually stored.
                        this.booster.WriteSearchPath(this.searchPathToWrite);
                        this.searchPathCache = null;
                    }
                }
            }
            catch
            {
                // In the event we've failed, we need to try to re-read the searchpath.
                OnSearchPathChanged(this, new EventArgs());
            }
        }
    
        /// <summary>
        /// Writes the given searchpath to the searchpath in the Machine's SolviTo directory.
        /// </summary>
        /// <param name="pathList">A list of searchpath elements to write.</param>
        public void WriteSearchPath(PathList pathList)
        {
            // Writes immediately on the calling thread. The stored list is also what a pending
            // metered timer will write when it fires.
            lock (this.searchPathToWriteLock)
            {
                this.searchPathToWrite = pathList;
                UnmeteredWriteSearchPath(new object());
            }
        }

        /// <summary>
        /// Schedules the given searchpath to be written to the Machine's SolviTo directory after the timeout period
        /// unless this function is called again.
        /// </summary>
        /// <param name="pathList"></param>
        void IScriptModel.MeteredWriteSearchPath(PathList pathList)
        {
            // This is a debounce. Each call replaces the pending list and pushes the one-shot
            // timer 2000 ms further out. For example, calls at 0 ms and 1500 ms lead to a single
            // write of the second list at about 3500 ms.
            lock (this.searchPathToWriteLock)
            {
                this.searchPathToWrite = pathList;

                // See whether we have already reserved a timer.
                if (this.searchPathTimer == null)
                {
                    // If not get a new one 
                    TimerCallback stateCheck = new TimerCallback(this.UnmeteredWriteSearchPath);
                    // The period is Timeout.Infinite, so the timer fires only once per schedule.
                    // Change re-arms the same timer instead of creating another one.
                    this.searchPathTimer = new Timer(stateCheck, null, MaxSearchPathWriteInterval, Timeout.Infinite);
                }
                else
                {
                    // If we already have a timer, change its schedule to start a little later.
                    this.searchPathTimer.Change(MaxSearchPathWriteInterval, Timeout.Infinite);
                }
            }
        }

        /// <summary>
        /// Performs a component-wise match of the given folder paths, ignoring a few subtle mid-path variations.
        /// </summary>
        /// <param name="folder1">Full path to folder 1.</param>
        /// <param name="folder2">Full path to folder 2.</param>
        /// <returns></returns>
        private static bool FolderMatch(string folder1, string folder2)
        {
            // The comparison ignores case and trailing dots and backslashes. For example,
            // "c:\Foo\." becomes "C:\FOO\" after the dots are trimmed and "C:\FOO" after the
            // backslashes are trimmed, so it matches "C:\FOO". Dots are trimmed before
            // backslashes, so the "\." ending is removed.
            string path1 = folder1.ToUpper().TrimEnd('.').TrimEnd('\\');
            string path2 = folder2.ToUpper().TrimEnd('.').TrimEnd('\\');
            return (path1 == path2);
        }
        #region New Activation Boost related methods

        /// <summary>
        /// Return all .activation files in the specified path.
        /// </summary>
        /// <param name="path"></param>
        /// <returns>List of filenames.</returns>
        public List<string> GetActivationFilesAtPath(string path)
        {
            try
            {
                // Any failure, including a folder that cannot be read, is reported as an empty
                // list.
                return this.booster.EnumerateActivationFiles(path);
            }
            catch
            {
                return new List<string>();
            }
        }   // End of GetActivationFilesAtPath

        /// <summary>
        /// Copies a single file.  This works even if the file is in a protected (i.e. "user cannot read/write")
        /// folder.  No deletion permission needed.  Returns file name without folder name.
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="fromPath"></param>
        /// <param name="toPath"></param>
        /// <returns></returns>
        public string CopyActivationFile(string fileName, string fromPath, string toPath)
        {
            // An exception thrown inside the BoostServiceException handler is not caught by the
            // general handler that follows it. Only errors from the copy call itself reach that
            // handler.
            try
            {
                return booster.CopyActivationFile(fileName, fromPath, toPath);
            }
            catch (BoostServiceException e)
            {
                string filePath = Path.Combine(fromPath, fileName);
                string s1 = string.Empty;
                // Each helper-service error code is mapped to a localized message. The path and
                // invalid-path messages name only the folder, while the others name the full file
                // path. Every case throws, with the original exception kept as the inner
                // exception.
                switch (e.ErrorCode)
                {
                    case "error_security":
                        s1 = string.Format(CoreStrings.CopyFileExceptionSecurity, filePath);
                        throw new Exception(s1, e);
                    case "error_invalid_path":
                        s1 = string.Format(CoreStrings.CopyFileExceptionInvalidPath, fromPath);
                        throw new Exception(s1, e);
                    case "error_path_too_long":
                        s1 = string.Format(CoreStrings.CopyFileExceptionPathTooLong, fromPath);
                        throw new Exception(s1, e);
                    case "error_not_found":
                        s1 = string.Format(CoreStrings.CopyFileExceptionNotFound, filePath);
                        throw new Exception(s1, e);
                    default:
                        s1 = string.Format(CoreStrings.CopyFileExceptionGeneral, filePath);
                        throw new Exception(s1, e);
                }
            }
            catch (Exception e)
            {
                string filePath = Path.Combine(fromPath, fileName);
                string s = string.Format(CoreStrings.CopyFileExceptionGeneral, filePath);
                throw new Exception(s, e);
            }
        }   // End of CopyActivationfile.

        /// <summary>
        /// Moves a single file.  This works even if the file is in a protected (i.e. "user cannot read/write")
        /// folder.  No deletion permission needed.  Returns file name without folder name.
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="fromPath"></param>
        /// <param name="toPath"></param>
        /// <returns></returns>
        public string MoveActivationFile(string fileName, string fromPath, string toPath)
        {
            // The copy runs first and throws on failure, so the source is never deleted unless the
            // copy succeeded.
            String s = CopyActivationFile(fileName, fromPath, toPath);

            try
            {
                // A failed delete is ignored. In that case the move returns normally and the file
                // exists in both folders.
                booster.DeleteFile(fromPath, fileName);
            }
            catch { }

            return s;
        }   // End of MoveActivationfile.
        #endregion
        #region Activation FTA License Server

        private bool UseFakeServer
        {
            get { return false; }
        }   // End of UseFakeServer.

        private string PrimaryUrl
        {
            get 
            {
                // The QA preference wins over every other choice of server.
                if (Singleton<AppPreference>.SharedInstance.UseQAServer)
                    return URL_QA_WS;

                if (this.UseFakeServer) 
                    return URL_FAKE_WS;

                return URL_MAIN_WS; 
            }
        }   // End of PrimaryUrl

        private string BackupUrl
        {
            get 
            {
                // In QA mode there is no backup server, so callers skip the retry when this
                // returns null.
                if (Singleton<AppPreference>.SharedInstance.UseQAServer)
                    return null;

                if (this.UseFakeServer) 
                    return URL_FAKE_WS;

                return URL_BACKUP_WS; 
            }
        }   // End of BackupUrl

        private void PerformWSQuery(string addr, ActRequestList reqList)
        {
            ActivationWebService webService = new ActivationWebService(addr);

            Tracer.TraceVerbose("PerformWSQuery: Querying server {0}", addr);

            // Prepare parallel request
            webService.BeginQuery();

            // Only requests whose serial has at least 9 characters, or whose product key has at
            // least 8, are sent. The others are left untouched.
            int numReq = 0;
            List<ActRequest> queriedRequests = new List<ActRequest>();
            foreach (ActRequest request in reqList)
            {
                string serial = request.serial;
                if ((serial.Length >= 9) || (request.productKey.Length >= 8))
                {
                    // The record index follows the order of queriedRequests, which is how answers
                    // are matched back to requests below.
                    webService.AppendQuery(numReq++, serial, request.productKey);
                    queriedRequests.Add(request);
                    // A request is marked failed before the call, so it stays failed unless a
                    // matching answer overwrites it.
                    request.success = eActReqSuccess.FailedQuery;
                }
            }

            // Query the service
            QueryOutRecord[] queryOutRecords = webService.CompleteQuery();

            // Store the answers
            if (queryOutRecords.Length != numReq)
            {
                // Provide the outcome to each and every request besides the count we can't reconcile.
                ActRequest firstActRequest = reqList[0];
                // When the answer count differs from the number sent, the error message is placed
                // only on the first request. The queried requests keep the FailedQuery status set
                // above.
                if (firstActRequest == null) firstActRequest = new ActRequest();
                firstActRequest.queryErrorMessage = CoreStrings.MSG_BADRESPONSELENGTH;
                firstActRequest.success = eActReqSuccess.FailedQuery;
            }
            else
            {
                int reqIndex = 0;
                foreach (QueryOutRecord rec in queryOutRecords)
                {
                    Tracer.TraceVerbose("PerformWSQuery: response for{0}; Success?: {1}; LicType={2}, Desc={3}",
                        rec.SerialNumber, rec.Success.ToString(), rec.LicenseType, rec.ProductDesc);

                    Tracer.TraceVerbose("   statusMsg={0}, Total={1}, Used={2}, Avail={3}",rec.StatusMessage,
                        rec.TotalInstalls, rec.UsedInstalls, rec.AvailableInstalls);

                    // The Nth answer is applied to the Nth queried request. This relies on the
                    // service returning answers in the order they were sent.
                    ActRequest request = queriedRequests[reqIndex++];
                    if (rec.Success)
                    {
                        request.numberAvail = rec.AvailableInstalls;
                        request.numberUsed = rec.UsedInstalls;
                        request.type = rec.LicenseType;
                        request.productDesc = rec.ProductDesc;
                        request.success = eActReqSuccess.SucceededQuery;
                    }
                    else
                    {
                        request.queryErrorMessage = rec.StatusMessage;
                        request.success = eActReqSuccess.FailedQuery;
                    }
                }
            }
        }	// END OF PerformWSQuery

        /// <summary>
        /// The backup server is tried only when the primary server throws. When every attempt
        /// fails, each request gets the primary server's error message.
        /// </summary>
        public void QueryActivationWS(ActRequestList reqList)
        {
            List<string> errors = new List<string>();

            try
            {
                PerformWSQuery(this.PrimaryUrl, reqList);
            }
            catch (Exception e)
            {
                errors.Add(string.Format("url={0}. {1}", this.PrimaryUrl, e.Message));

                // Exception does not stop exection, only publish exception in Product Improvement.
                ExceptionManager.Publish("Error performing a license query from " + this.PrimaryUrl + ".", e);

                // Failed to obtain licenses from main website, so try the backup website.
                Tracer.TraceCritical("PageWSQuery.QueryLicense: Fetch attempt from '{0}' failed.\nReason={1}", 
                    this.PrimaryUrl, e.ToString());

                if (BackupUrl != null)
                {
                    try
                    {
                        Tracer.TraceVerbose("PageWSQuery.QueryLicense: Making 2nd fetch attempt from '{0}'",
                            this.BackupUrl);

                        PerformWSQuery(BackupUrl, reqList);
                    }
                    catch (Exception e2)
                    {
                        errors.Add(string.Format("url={0}. {1}", this.BackupUrl, e2.Message));

                        // Exception does not stop exection, only publish exception in Product Improvement.
                        ExceptionManager.Publish("Error performing a license query from " + this.BackupUrl + ".", e2);

                        Tracer.TraceCritical("PageWSQuery.QueryLicense: Query attempt from '{0}' failed.\nReason={1}",
                                               this.BackupUrl, e2.ToString());

                        foreach (ActRequest request in reqList)
                        {
                            request.queryErrorMessage = e.Message;
                            request.success = eActReqSuccess.FailedQuery;
                        }
                    }
                }
                else
                {
                    foreach (ActRequest request in reqList)
                    {
                        request.queryErrorMessage = e.Message;
                        request.success = eActReqSuccess.FailedQuery;
                    }
                }
            }
        }	// END OF QueryActivationServer

        /// <summary>
        /// The text is written as the current user first. If that throws, the same text is written
        /// as ASCII through the helper service. If that also fails, the first exception is
        /// rethrown.
        /// </summary>
        private void SaveLicense(string destination, string licenseName, string licenseText)
        {
            // originally license text uses '\n' for substitute of '\r\n'
            licenseText = licenseText.Replace("\n", "\r\n");
            try
            {
                // Attempt to write the license file using FTALicense's security level,
                // dependent on the user running this.
                using (StreamWriter sw = new StreamWriter(Path.Combine(destination, licenseName)))
                {
                    sw.Write(licenseText);
                    sw.Flush();
                }
            }
            catch (Exception e)
            {
                // Save as long as we have permission LocalService.
                try
                {
                    // Preferably P/Invoke LocalService to write the file in this folder.  Try any
                    // other method the executable may fail because of security reasons.
                    booster.WriteFile(destination, licenseName, Encoding.ASCII.GetBytes(licenseText));
                }
                catch
                {
                    // If there are unanticipated error, throw the one unexpectedly occured in StreamWriter.
                    throw e;
                }
            }
        }   // End of SaveLicense

        /// <summary>
        /// Removes every character that is not valid in a file name. In the C# source "\\\\" is two
        /// backslashes, which becomes an escaped backslash inside the regex character class. For
        /// example, "PC:01" becomes "PC01".
        /// </summary>
        private static string MakeFileNameFriendly(string evilString)
        {
            string goodString = new string(Path.GetInvalidFileNameChars());
            goodString += "\\\\"; // Path.GetInvalidFileNameChars doesn't include the "\" symbol.
            Regex regex = new Regex(string.Format("[{0}]", goodString));
            return regex.Replace(evilString, "");
        }   // End of MakeFileNameFriendly

        /// <summary>
        /// Expects names shaped like "HOST" + hostid + "_" + machine name. The "HOST" prefix is
        /// case-sensitive, but the hostid comparison ignores case. For example, "HOST001122_pc.lic"
        /// matches a HostID of "001122". The first match wins, and any exception gives null.
        /// </summary>
        internal static HostIDInfo HostIDForFileName(string initialFileName, HostIDList hostIDList)
        {
            if (initialFileName == null) return null;
            try
            {
                if (!initialFileName.StartsWith("HOST"))
                    return null;

                foreach (HostIDInfo hid in hostIDList)
                {
                    // look for hostid prefixed after HOST; assumes name is HOST+hostid+"_"+'machine name'.lic
                    String tFile = initialFileName.Substring(4);
                    if (tFile.ToUpper().StartsWith(hid.HostID.ToUpper()))
                    {
                        return hid;
                    }
                }
            }
            catch
            {
            }
            return null;
        }   // End of HostIDForFileName

        /// <summary>
        /// Prefixes the file name with the sanitized machine name, for example "PC1" and
        /// "HOST001122_pc.lic" give "PC1_HOST001122_pc.lic". If there is no host, or the sanitized
        /// name is empty, the name is returned unchanged.
        /// </summary>
        internal static string ImproveFileName(string initialFileName, HostIDInfo hostID)
        {
            if (hostID == null)
                return initialFileName;

            // We know what machine name corresponds to the HOSTID specified in the license.
            try
            {
                string safeName = MakeFileNameFriendly(hostID.Name);
                if (string.IsNullOrEmpty(safeName))
                    return initialFileName;

                return string.Format("{0}_{1}", safeName, initialFileName);
            }
            catch { }
            return initialFileName;
        }   // End of ImproveFileName

        /// <summary>
        /// Performs the grunt work of an Fetch License task.
        /// </summary>
        /// <param name="destination"></param>
        /// <param name="reqList"></param>
        /// <param name="hostIDList"></param>
        /// <param name="addr"></param>
        /// <returns></returns>
        private string PerformWSFetch(string destination, ActRequestList reqList, HostIDList hostIDList, string addr,
                                      out List<string> fileList)
        {
            // The list is created first, so the out parameter is set even when this method throws.
            fileList = new List<string>();

            string errorMessage = null;

            ActivationWebService webService = new ActivationWebService(addr);

            ActRequest firstActRequest = null;

            try
            {
                Tracer.TraceVerbose("Model.PerformWSFetch(addr={0})", addr);

                string[] extraHostIDIndentifier = new string[0];

                // Prepare parallel request
                webService.BeginActivate();
                int numReq = 0;
                foreach (ActRequest request in reqList)
                {
                    string[] reqHostID = { request.hostid };

                    // Every request is marked failed before the call. Nothing below sets it back
                    // to success.
                    request.success = eActReqSuccess.FailedAct;
                    webService.AppendActivate(numReq, reqHostID, extraHostIDIndentifier, request.serial, request.productKey, request.numberRequest);
                    numReq++;

                }

                // Query the service
                ActivateOutData activateInfo = webService.CompleteActivate();

                // Store the answers

                // There isn't a way to match up the number returned or the order and it wouldn't
                // help for a modal dialog since the session and individual requests are finished.
                // Criteria for success - at least some make it
                if (activateInfo.LicenseArray.Length > 0)
                {
                    // Store the license files.
                    foreach (ActivateOutLicense rec in activateInfo.LicenseArray)
                    {
                        // Returned files cannot be matched to requests, so the host is worked out
                        // from the file name instead.
                        HostIDInfo hostIDInfo = HostIDForFileName(rec.FileName, hostIDList);

                        String licenseName = ImproveFileName(rec.FileName, hostIDInfo);

                        // The full filepath may contain the subfolders.  Take the (potentially) stub version of the filepath
                        // for adding it to fileList.
                        String s = licenseName;

                        // Create subfolder under the license specified.
                        string destinationFolder = destination;
                        // A file for a known computer is saved in a subfolder named after it, and
                        // fileList records it as "Computer\file". Other files go straight into
                        // destination and are listed by name only.
                        if (hostIDInfo != null && !string.IsNullOrEmpty(hostIDInfo.ComputerName))
                        {
                            destinationFolder = Path.Combine(destination, hostIDInfo.ComputerName);
                            s = string.Format(@"{0}\{1}", hostIDInfo.ComputerName, licenseName);
                        }

                        // If any save throws, the catch below sends a negative acknowledgement,
                        // even when earlier files were already saved.
                        SaveLicense(destinationFolder, licenseName, rec.LicenseText);

                        // Add the license file.
                        fileList.Add(s);
                    }

                    // Notify server that we've successfully activated all the activation files.
                    webService.Acknowledge(true);
                }
                else if (activateInfo.ErrorArray.Length >= 1 && activateInfo.ErrorArray[0].ErrorMsg.Length > 0)
                {
                    // When no licenses come back, the first error message from the service is
                    // reported.
                    errorMessage = activateInfo.ErrorArray[0].ErrorMsg;
                }
                else
                {
                    // Some or -all- of the queried information was returned from the web service, but not
                    // the requested activation files.
                    firstActRequest = reqList[0];
                    if (firstActRequest != null)
                        errorMessage = firstActRequest.queryErrorMessage;
                    else
                        errorMessage = CoreStrings.MSG_BADRESPONSELENGTH;
                }
            }
            catch (Exception e)
            {
                // Publish exception in Product Improvement
                ExceptionManager.Publish(e);

                // If http communications succeeded, the server may be trying to carry out a transaction,
                // and there's a consequence of a lost license activation information just because we
                // might not eventually get activation files downloaded.
                try
                {
                    // A failure to acknowledge is swallowed, so the original fetch error is the
                    // one that gets thrown.
                    webService.Acknowledge(false);
                }
                catch (Exception ignoreException)
                {
                    ExceptionManager.SwallowException(ignoreException, "Unable to acknowledge.");
                }

                string s = "Unable to perform fetch.";
                // An access-denied message is passed on as is. Every other failure is reported
                // with a generic message.
                if (e is UnauthorizedAccessException)
                    s = e.Message;
                throw ExceptionManager.CloneException(s, e);
            }

            // Log success for each requested activation
            if (string.IsNullOrEmpty(errorMessage))
            {
                foreach (ActRequest request in reqList)
                {
                    try
                    {
                        Singleton<FTDiagnostics>.SharedInstance.LogAuditRetrieve(request);
                    }
                    catch (Exception ex)
                    {
                        ExceptionManager.SwallowException(ex);
                    }
                }
            }

            return errorMessage;
        }   // End of PerformWSFetch

        public string RetrieveFromActivationWS(string destination, ActRequestList reqList,
                                              HostIDList hostIDList, out List<string> fileList)
        {
            string errorMessage = null;
            fileList = null;

            Tracer.TraceVerbose("Model.FetchLicense: Fetching license");

            try
            {
                // PerformWSFetch creates a new fileList on every attempt, so after a backup retry
                // the list holds only the backup server's files.
                errorMessage = PerformWSFetch(destination, reqList, hostIDList, this.PrimaryUrl, out fileList);
            }
            catch (Exception e)
            {
                ExceptionManager.SwallowException(e, "First attempt to fetch license failed.");

                Tracer.TraceCritical("Model.FetchLicense: Fetch attempt from '{0}' failed.\n{1}",
                                       this.PrimaryUrl, e.Message);

                if (BackupUrl != null)
                {
                    try
                    {
                        errorMessage = PerformWSFetch(destination, reqList, hostIDList, this.BackupUrl, out fileList);
                    }
                    catch (Exception e2)
                    {
                        Tracer.TraceCritical("Model.FetchLicense: Fetch attempt from backup site '{0}' failed.\n{1}",
                                              this.BackupUrl, e2.Message);

                        // When the backup also fails, the primary server's error message is
                        // returned.
                        errorMessage = e.Message;
                    }
                }
                else
                {
                    errorMessage = e.Message;
                }
            }

            Tracer.TraceVerbose("Model.FetchLicense: Done fetching license");

            return errorMessage;
        }	// END of FetchLicense

        /// <summary>
        /// Returns null on success and an error message otherwise. The backup server is tried only
        /// when the primary server throws.
        /// </summary>
        public string RehostViaActivationWS(RehostList rehostList)
        {
            string errorMessage = null;

            Tracer.TraceVerbose("Model.RehostViaActivationWS: Rehosting license");

            try
            {
                ActivationWebService webService = new ActivationWebService(this.PrimaryUrl);

                webService.Rehost(rehostList);
            }
            catch (Exception e)
            {
                ExceptionManager.SwallowException(e, "First attempt to rehost license failed.");

                Tracer.TraceCritical("Model.RehostViaActivationWS: Rehost attempt from '{0}' failed.\n{1}",
                                       this.PrimaryUrl, e.Message);

                if (BackupUrl != null)
                {
                    try
                    {
                        ActivationWebService webService = new ActivationWebService(this.BackupUrl);

                        webService.Rehost(rehostList);
                    }
                    catch (Exception e2)
                    {
                        Tracer.TraceCritical("Model.RehostViaActivationWS: Rehost attempt from backup site '{0}' failed.\n{1}",
                                               this.BackupUrl, e2.Message);

                        errorMessage = e.Message;
                    }
                }
                else
                {
                    errorMessage = e.Message;
                }
            }

            Tracer.TraceVerbose("Model.RehostViaActivationWS: Done rehosting license");

            return errorMessage;
        }	// END OF FetchLicense

        #endregion // Activation FTA License Server

        /// <summary>
        /// Gets the directory where FTA license help topics are located.
        /// </summary>
        public string HelpDirectory
        {
            get { return Singleton<AppPreference>.SharedInstance.GetHelpDirectory(); }
        }   // End of HelpDirectory.

        /// <summary>
        /// Gets the full path to the log file maintained by FTALicense.
        /// </summary>
        public string LogFile
        {
            get { return Singleton<AppPreference>.SharedInstance.GetLogFile(); }
        }   // End of LogFile.

        /// <summary>
        /// Obtains the path to an actual file that is in FTALicense's directory, but ignoring
        /// the installation folder being possibly overridden by the FTALicense.exe.config setting.
        /// </summary>
        /// <param name="exeName">Name of an executable</param>
        /// <returns>A full path to the executable specified.</returns>
        internal static string GetFullFilePath(string exeName)
        {
            // where is FTAView.exe folder
            string basePath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            
            // If the executable is not next to this assembly, the parent folder is used instead.
            // That folder is not checked for the file.
            if (!File.Exists(Path.Combine(basePath, exeName)))
                basePath = Directory.GetParent(basePath).ToString();

            // for the migration tools
            String toolPath = Path.Combine(basePath, exeName);
            return toolPath;
        }   // End of GetFullFilePath

        #region Borrow and Return Features
        public void BorrowFeature(FeatureInfo feature, BorrowParameters borrowParameters)
        {
            // The current searchpath is passed as a full path string, so the borrow sees the
            // latest cached or freshly read list.
            adapter.Borrow(feature.FeatureName, feature.ProductName, feature.Version, feature.SerialNumber,
                borrowParameters.Expiration, borrowParameters.Duration.Days, borrowParameters.Duration.Hours,
                this.GetSearchPathCopy().FullPath);

            // The audit entry is written only after Borrow returns. If the borrow throws, nothing
            // is logged.
            Singleton<FTDiagnostics>.SharedInstance.LogAuditBorrow(feature, borrowParameters);
        }   // End of BorrowFeature

        public void ReturnFeature(FeatureInfo feature)
        {
            // The last boolean is true only for a user-context borrow.
            adapter.Return(feature.FeatureName, feature.SerialNumber, feature.Version, 
                feature.BorrowContext == BorrowContext.User, this.GetSearchPathCopy().FullPath);

            Singleton<FTDiagnostics>.SharedInstance.LogAuditReturn(feature);
        }   // End of ReturnFeature()
        #endregion Borrow and Return Features

        #region Start and Refresh Features
        public bool RefreshFeatureListAsync()
        {
            return adapter.RefreshFeatureListAsync();
        }   // End of RefreshFeatureListAsync()

        public void RefreshFeatureListAsyncCancel()
        {
            adapter.RefreshFeatureListAsyncCancel();
        }   // End of CancelRefreshFeatureListAsync()
        #endregion Start and Refresh Features



        EventHandler<ProgressChangedEventArgs> refreshFeatureListBeginHandlers;
        public event EventHandler<ProgressChangedEventArgs> RefreshFeatureListBegin
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { this.refreshFeatureListBeginHandlers += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { this.refreshFeatureListBeginHandlers -= value; }
        }   // End of Property RefreshFeatureListBegin.

        EventHandler<FeatureEventArgs> refreshFeatureListProgressChangedHandlers;
        public event EventHandler<FeatureEventArgs> RefreshFeatureListProgressChanged
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { this.refreshFeatureListProgressChangedHandlers += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { this.refreshFeatureListProgressChangedHandlers -= value; }
        }   // End of Property RefreshFeatureListProgressChanged.

        EventHandler<RefreshFeatureListCompletedEventArgs> refreshFeatureListCompletedHandlers;
        public event EventHandler<RefreshFeatureListCompletedEventArgs> RefreshFeatureListCompleted
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { this.refreshFeatureListCompletedHandlers += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { this.refreshFeatureListCompletedHandlers -= value; }
        }   // End of Property RefreshFeatureListCompleted.

        EventHandler<ProgressChangedEventArgs> refreshBorrowListCompletedHandlers;
        public event EventHandler<ProgressChangedEventArgs> RefreshBorrowListCompleted
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { this.refreshBorrowListCompletedHandlers += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { this.refreshBorrowListCompletedHandlers -= value; }
        }   // End of Property RefreshBorrowListCompleted.


        #region Async Event delegation
        private void OnRefreshFeatureListBegin(object sender, ProgressChangedEventArgs eventArgs)
        {
            // The handler is copied to a local first, so an unsubscribe between the null check and
            // the call cannot cause a null call.
            EventHandler<ProgressChangedEventArgs> handler = refreshFeatureListBeginHandlers;
            if (handler != null)
            {
                handler(this, eventArgs);
            }
        }   // End of OnRefreshFeatureListBegin.

        private void OnRefreshFeatureListCompleted(object sender, RefreshFeatureListCompletedEventArgs eventArgs)
        {
            EventHandler<RefreshFeatureListCompletedEventArgs> handler = refreshFeatureListCompletedHandlers;
            if (handler != null)
            {
                handler(this, eventArgs);
            }
        }   // End of OnRefreshFeatureListCompleted.

        private void OnRefreshBorrowListCompleted(object sender, ProgressChangedEventArgs eventArgs)
        {
            EventHandler<ProgressChangedEventArgs> handler = refreshBorrowListCompletedHandlers;
            if (handler != null)
            {
                handler(this, eventArgs);
            }
        }   // End of OnRefreshBorrowListCompleted.

        private void OnRefreshFeatureListChanged(object sender, FeatureEventArgs eventArgs)
        {
            EventHandler<FeatureEventArgs> handler = refreshFeatureListProgressChangedHandlers;
            if (handler != null)
            {
                handler(this, eventArgs);
            }
        }   // End of OnRefreshFeatureListChanged.
        #endregion Async Event delegation

        public ServerStatus GetServerStatus()
        {
            return adapter.GetServerStatus();
        }   // End of GetServerStatus()

        public bool ServerStartAsync()
        {
            return adapter.ServerStartAsync();
        }   // End of ServerStartAsync()

        public bool ServerStopAsync()
        {
            return adapter.ServerStopAsync();
        }   // End of ServerStopAsync()

        public bool ServerRefreshAsync()
        {
            return adapter.ServerRefreshAsync();
        }   // End of ServerRefreshAsync()

        public HostIDList GetHostIDs()
        {
            return adapter.GetHostIDs();
        }   // End of GetHostIDs()

        /// <summary>
        /// Returns an unsigned number representing the TCP/IP port the helper serivce is.  If there is no
        /// role server registry key, this is an indication the NETWORK SERVICE has been tampered with.
        /// </summary>
        public int HelperServiceTcpPort
        {
            get
            {
                // This may have a SecurityException raised, if our executable has been tampered with.
                return ActivationBoostClient.TcpPort;
            }
        }   // End of public int HelperServiceTcpPort

        /// <summary>
        /// Makes an attempt to start SolviTo Activation Helper service.  Does not report success/fail status.
        /// </summary>
        public void StartHelperService()
        {
            using (Process proc = new Process())
            {
                proc.StartInfo.FileName = "net.exe";
                // Starts the service through net.exe by its display name. Success is not checked.
                proc.StartInfo.Arguments = "start \"SolviTo Activation Helper\"";

                proc.StartInfo.UseShellExecute = false;
                proc.StartInfo.CreateNoWindow = true;
                proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                try
                {
                    // The wait stops after 30000 ms, but the process is not killed if it is still
                    // running.
                    proc.Start();

                    // Wait up to 30 seconds.
                    proc.WaitForExit(30000);
                }
                catch (Exception e)
                {
                    // Even this attempt fails, FTAView would eventually attempt to start the service the appropriate way,  
                    // instead of crudely start it.
                    ExceptionManager.SwallowException(e);
                }
            }
        }   // End of StartHelperService

        public void RestartHelperService()
        {
            using (Process proc = new Process())
            {
                proc.StartInfo.FileName = "net.exe";
                // Failures of the stop step are swallowed, so the start step always runs
                // afterwards.
                proc.StartInfo.Arguments = "stop \"SolviTo Activation Helper\"";

                proc.StartInfo.UseShellExecute = false;
                proc.StartInfo.CreateNoWindow = true;
                proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                try
                {
                    proc.Start();

                    // Wait up to 30 seconds.
                    proc.WaitForExit(30000);
                }
                catch (Exception e)
                {
                    // Even if the stop fails it may have succeeded.  Or the Stop fails because there's
                    // other services being dependent on the service.  It doesn't matter. 
                    ExceptionManager.SwallowException(e);
                }
            }

            StartHelperService();
        }   // End of RestartHelperService

        public HelperServiceStatus GetHelperServiceStatus()
        {
            try
            {
                // Call a Middleware function that returns a well-known string.
                // GetBoostServiceVersion may throw an exception and be ok.
                string boostServerVersion = booster.GetBoostServiceVersion();

                // Only the major and minor parts are compared. For example, "6.11.3" against
                // "6.11.9" is OK, while "6.10.0" gives WrongVersion.
                string[] myVersion = boostServerVersion.Split('.');

                var fileVersion = this.FTACoreVersion;
                // Some systems will report fully qualified version.
                string[] serverVersion = fileVersion.Split('.');

                // Check each of the version levels to be equal to our internal version level.
                if (int.Parse(myVersion[0]) != int.Parse(serverVersion[0]))
                    return HelperServiceStatus.WrongVersion;
                if (int.Parse(myVersion[1]) != int.Parse(serverVersion[1]))
                    return HelperServiceStatus.WrongVersion;
                // We don't care about a revision level difference.
                return HelperServiceStatus.OK;
            }
            catch (BoostServiceException bse)
            {
                // A helper-service error falls through to the process check below, which decides
                // between Unreachable, MaybeNotRunning and NotRunning.
                ExceptionManager.SwallowException(bse);
            }
            catch(Exception e)
            {
                // If there are security restrictions that prevent Middleware from reading the FTA\common folder, it's OK.
                ExceptionManager.SwallowException(e);
                // Any other failure, including a parse error, is treated as OK.
                return HelperServiceStatus.OK;
            }

            // The failure reason comes out of the function call as an exception.  Mostly it's that the
            // service is not running.
            if (IsHelperServiceRunning() == true)
                return HelperServiceStatus.Unreachable;

            // The process lookup runs a second time here, so its result can differ from the first
            // lookup.
            if (IsHelperServiceRunning() == null)
                return HelperServiceStatus.MaybeNotRunning;

            // OK.  So the service isn't running.  Regardless of whether it was installed or running.
            return HelperServiceStatus.NotRunning;
        }   // END OF public HelperServiceStatus GetHelperServiceStatus()

        /// <summary>
        /// Determines whether the service FTActivationBoost.exe is running.
        /// A false return value means the service isn't running, but can't indicate whether it was supposed to run
        /// (i.e. it could have been uninstalled)
        /// A null return value means the status could not be determined.
        /// </summary>
        /// <returns></returns>
        private bool? IsHelperServiceRunning()
        {
            try
            {
                // Determine whether the service is running by finding a process with that name.
                Process[] processes = Process.GetProcessesByName("FTActivationBoost");

                // The check is true when any process with this name exists for the current user's
                // view of the processes.
                return processes.Length > 0;
            }
            catch(Exception e)
            {
                ExceptionManager.SwallowException(e);
                return null;
            }
        }   // End of Model.IsHelperServiceRunning

        public ManualActivationInfo CreateManualActivationInfo()
        {
            return this.adapter.CreateManualActivationInfo();
        }   // End of CreateManualActivationInfo.

        /// <summary>
        /// Makes an attempt to write an activation file.
        /// </summary>
        /// <param name="info"></param>
        /// <returns></returns>
        public string WriteActivationFile(ManualActivationInfo info)
        {
            return this.adapter.WriteActivationFile(info);
        }   // End of WriteActivationFile.
    }   // End of class Model.
}   // End of namespace TorvaZa.SolviTo.FTACore.
