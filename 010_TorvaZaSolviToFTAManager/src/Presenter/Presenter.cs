using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using TorvaZa.SolviTo.FTACore;
using TorvaZa.SolviTo.FTAManager.View;

namespace TorvaZa.SolviTo.FTAManager.Presenter
{
    /// <summary>
    /// Presenter between the view and the tool model. Every long operation follows one pattern:
    /// create a progress form on the UI thread, start the work on a thread-pool delegate, block in
    /// the modal progress form, then call EndInvoke. Fields marked "from the background task" are
    /// written on that worker thread and read only after EndInvoke returns.
    /// </summary>
    class Presenter : IUserActionHandler
    {
        #region Private
        const string Notepad = "Notepad.exe"; 

        // Task variables
        private List<FeatureInfo> featuresToBorrow;            // Features selected for borrow, from the UI
        private List<FeatureInfo> successfulBorrows;           // Successful borrowings, from the background task
        private int borrowHours;                               // Borrow duration
        private bool querySuccess;                             // Query result, from the background task
        private bool getActivationSuccess;                     // Fetch result, from the background task
        private ActRequestList activationItems = new ActRequestList();   // Activation requests, from the UI for GetNew. Content is query results.
        private List<string> activationFileList;               // Activation file list, from the background task

        // UI models
        private ListPresentationModel<FeatureInfo, FeatureInfo.SortOrder> featureListOnBorrowPage;
        private ListPresentationModel<FeatureInfo, FeatureInfo.SortOrder> featureListOnFindAvailablePage;
        private List<FeatureInfo> borrowedFeatures;
        private String activationFileDestination = FTACommon.PathElementLocal.Default;
        private bool isDownloadingForThisComputer = true;
        private Dictionary<string, string> moveFileResults = new Dictionary<string, string>();

        // Local host ID caching
        private HostIDList localHostIDCache = new HostIDList();

        // Imported host ID cache
        private HostIDList importedHostIDCache = new HostIDList();

        // Host ID file location
        private string hostIDFileName = Strings.DefaultTransportFileName;
        private string hostIDFilePath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);

        // Rehost
        private ConnectionType rehostConnectionType;
        private Dictionary<string, TransportFile> rehostImportFiles = new Dictionary<string, TransportFile>();
        private RehostList rehostResultList;
        private string rehostFileSpec;
        private string errorMessageFromBackgroundRehost;

        // Return
        private List<FeatureInfo> successfulReturns;

        private Set<string> serverPathElementsToKeep;

        IView view;
        IToolModel model;

        public List<FeatureInfo> OnGetSuccessfulBorrows()
        {
            return successfulBorrows;
        }

        private TimeSpan MaxBorrowDurationForFeatureList(List<FeatureInfo> features)
        {
            // There are two considerations in constraining the borrow request: cap on borrow hours
            // for each feature, and expiration date for each feature. Get the cap out of the way
            // up frot. If there are no features in the list, short-circuit boolean logic will
            // lead us to just return the zero TimeSpan we initial value this variable with.
            if (features.Count < 1)
            {
                // Zero means nothing may be borrowed when the list is empty.
                return new TimeSpan(0, 0, 0);
            }

            // Now start with the FeatureInfo objects. For each one, check the cap on borrow
            // hours and the expiration date (if any). We won't permit a user to set a borrow
            // hours higher than any cap in the list. We also won't permit the expiration
            // date to be exceeded.
            int minMaxHours = Int32.MaxValue;
            DateTime minExpiryDate = DateTime.MaxValue;

            foreach (FeatureInfo feature in features)
            {
                minMaxHours = Math.Min(minMaxHours, feature.MaxBorrowHours);

                // Expired features and features with no expiry date do not lower the date cap.
                // They still lower the hours cap above.
                if (!feature.IsExpired && feature.ExpiryDate != null)
                {
                    if (feature.ExpiryDate < minExpiryDate)
                    {
                        minExpiryDate  = (DateTime)feature.ExpiryDate;
                    }
                }
            }

            // Now take the min # hours, and compare to the floor # of hours to expiration date.
            // The one with the lower floor value is the cap. We need this cap because the user
            // settable borrow duration is an int so that doesn't allow us to use the expiration
            // date being a datetime as limiting factor. So, that's why we floor the actual time
            // span to expiration.
            TimeSpan maxBorrowTime = new TimeSpan(minMaxHours, 0, 0);
            // DateTime.MaxValue is the marker for "no expiry date seen", so the date cap is
            // skipped in that case.
            if (minExpiryDate < DateTime.MaxValue)
            {
                // Duration makes the span positive, so a date already past still gives its
                // distance from now. For example, an expiry 30 hours ago and one 30 hours ahead
                // both give 30 hours.
                TimeSpan expiryTime = (minExpiryDate - DateTime.Now).Duration();
                if (expiryTime < maxBorrowTime)
                {
                    maxBorrowTime = expiryTime;
                }
            }

            // Return the min which should have been respected by the UI.
            return maxBorrowTime;
        }

        public void OnSetBorrows(IWin32Window parentForm, List<FeatureInfo> list)
        {
            // Filter out according to criteria described in the spec.
            Dictionary<string, FeatureInfo> allowed = new Dictionary<string,FeatureInfo>();
            foreach (FeatureInfo info in list)
            {
                string featureName = info.FeatureName.ToLower();
                if (allowed.ContainsKey(featureName))
                {
                    FeatureInfo oldInfo = allowed[featureName];
                    // Names are matched case-insensitively. The first entry seen for a name is
                    // always kept, even if it has no available count. A later duplicate replaces
                    // it only when that duplicate has a positive available count and a strictly
                    // higher version. For example, "A" v1 with count 0 followed by "A" v2 with
                    // count 3 keeps v2, but the reverse order keeps v2 because v1 is not higher.
                    if (info.AvailableCount > 0 && info.VersionAsDouble > oldInfo.VersionAsDouble)
                    {
                        allowed[featureName] = info;
                    }
                }
                else
                {
                    allowed[featureName] = info;
                }
            }

            // The order follows the dictionary's values, not the order of the input list.
            featuresToBorrow = new List<FeatureInfo>(allowed.Values);
        }

        public int OnGetMaxBorrowHours()
        {
            int maxBorrowTime = Int32.MaxValue;

            // When nothing has been selected yet, the result is Int32.MaxValue, which means "no
            // cap".
            if (featuresToBorrow != null)
            {
                foreach (FeatureInfo info in featuresToBorrow)
                {
                    maxBorrowTime = Math.Min(maxBorrowTime, info.MaxBorrowHours);
                    if (info.ExpiryDate != null)
                    {
                        // ExpiryDate is checked even when the feature is expired; an expired date
                        // yields 0 hours.
                        maxBorrowTime = Math.Min(maxBorrowTime, GetHoursToExpiry(info.ExpiryDate));
                    }
                }
            }

            return maxBorrowTime;
        }

        public int GetHoursToExpiry(DateTime? date)
        {
            // Hours are counted from midnight today, not from now. A date two days after today's
            // midnight gives 48 even late in the day. A date before today gives 0. A null date
            // fails the comparison, so the difference is null, GetValueOrDefault gives a zero
            // span, and the result is 0.
            if (DateTime.Today > date)
            {
                return 0;
            }

            TimeSpan? timeSpan = date - DateTime.Today;
            // The cast truncates toward zero, so 47.9 hours becomes 47.
            return (int)timeSpan.GetValueOrDefault().TotalHours;
        }

        public int OnGetBorrowHours()
        {
            return borrowHours;
        }

        public void OnSetBorrowHours(int value)
        {
            borrowHours = value;
        }

        public void OnFeatureBorrowRequested()
        {
            // Only the borrowable features among those selected are borrowed, for the user settable borrow time.
            List<FeatureInfo> borrows = featuresToBorrow;
            // Only IsBorrowable entries are sent. If none qualify, nothing is borrowed and the
            // refresh below does not run either.
            List<FeatureInfo> borrowsToExecute = borrows.FindAll(delegate(FeatureInfo f) { return f.IsBorrowable; });
            
            if (borrowsToExecute.Count <= 0)
            {
                return;
            }

            // borrowHours is used as set through OnSetBorrowHours. It is not clamped here against
            // OnGetMaxBorrowHours.
            TimeSpan borrowDuration = new TimeSpan(borrowHours, 0, 0);
            BorrowParameters parameters = new BorrowParameters(borrowDuration);
            DoBorrows(borrowsToExecute, parameters);
            // The refresh runs after EndInvoke, so successfulBorrows is complete before the lists
            // are rebuilt.
            OnFeatureRefreshRequested();
        }

        private void BorrowFeatureWithRetries(FeatureInfo feature, BorrowParameters borrowParameters)
        {
            int attempts = 0;
            while (true)
            {
                try
                {
                    model.BorrowFeature(feature, borrowParameters);
                    break;
                }
                catch (Exception e)
                {
                    // The first call plus BorrowRetries retries. For example, BorrowRetries = 2
                    // allows up to 3 calls, with a delay between each. A cancel stops further
                    // retries immediately.
                    if (view.ProgressFormUserCanceled || attempts >= Singleton<UserPreference>.SharedInstance.BorrowRetries)
                    {
                        throw e;
                    }

                    // Retry.
                    ++attempts;
                    // The sleep is on the worker thread, so the modal progress form stays
                    // responsive and can set the cancel flag.
                    System.Threading.Thread.Sleep(Singleton<UserPreference>.SharedInstance.BorrowRetryDelay);
                    // Cancel is checked again after the delay, so a cancel pressed during the wait
                    // does not trigger one more call.
                    if (view.ProgressFormUserCanceled)
                    {
                        throw e;
                    }
                }
            }
        }

        private delegate void BorrowBackgroundTaskDelegate(List<FeatureInfo> features, BorrowParameters borrowParameters);

        private void BorrowBackgroundTask(List<FeatureInfo> features, BorrowParameters borrowParameters)
        {
            // Waits until the form exists before reporting to it or closing it; otherwise a close
            // could race the form's creation.
            view.ProgressFormWaitForLoad();
            var requests = new List<string>();
            try
            {
                int itemCount = 1;
                // successfulBorrows is replaced at the start of each run, so it only ever holds
                // this run's successes.
                this.successfulBorrows = new List<FeatureInfo>();
                foreach (FeatureInfo f in features)
                {
                    try
                    {
                        if (view.ProgressFormUserCanceled)
                        {
                            // Cancel is checked before each feature. Features already borrowed
                            // stay borrowed, and the rest are skipped.
                            break;
                        }

                        // The count starts at 1, so progress shows completion including the
                        // current item. For example, with 4 features the reports are 25, 50, 75,
                        // 100.
                        int progress = itemCount * 100 / features.Count;
                        ++itemCount;
                        string progressText = String.Format(Strings.BorrowProgressDetail, f.FeatureName);
                        view.ProgressFormReportProgress(progressText, progress);

                        BorrowFeatureWithRetries(f, borrowParameters);
                        this.successfulBorrows.Add(f);
                        requests.Add(f.FeatureName);
                    }
                    catch (Exception e)
                    {
                        string name = "";
                        if(f!= null && f.FeatureName != null)
                        {
                            name = f.FeatureName;
                        }
                        // A failure on one feature is reported and swallowed so the remaining
                        // features are still attempted.
                        view.ProgressFormAddResult(String.Format("{0}: {1}", name, e.Message));
                        ExceptionManagement.ExceptionManager.SwallowException(e);
                    }
                }
            }
            finally
            {
                // Closing the form in finally releases ProgressFormShowModal on the UI thread even
                // if the loop throws; otherwise the caller would block forever.
                view.ProgressFormClose();
            }
        }

        private void DoBorrows(List<FeatureInfo> features, BorrowParameters borrowParameters)
        {
            if (features.Count < 1)
            {
                return;
            }

            view.ProgressFormCreate(Strings.BorrowProgress);

            // Create and schedule the background task.
            BorrowBackgroundTaskDelegate f = new BorrowBackgroundTaskDelegate(BorrowBackgroundTask);
            // Arguments are passed to BeginInvoke rather than read from fields, so the worker uses
            // the list captured at the call.
            IAsyncResult ar = f.BeginInvoke(features, borrowParameters, null, null);

            // ProgressFormShowModal blocks until the background task closes the progress form,
            // at which point it will then return here. Then, EndInvoke blocks to wait for the
            // background task to complete.
            view.ProgressFormShowModal();
            // EndInvoke rethrows any exception from the worker that escaped its own handlers.
            f.EndInvoke(ar);
        }

        public bool IsDownloadingForThisComputer
        {
            get
            {
                return isDownloadingForThisComputer;
            }    
        }

        public string GetDefaultHostIDFileLocation()
        {
            // Drives are enumerated twice, so the drive list must be a sequence that can be
            // re-enumerated.
            IEnumerable<DriveInfo> drives = FTACommon.PathList.GetRemovableDrives();

            // Prefer drive that has an activations directory on the root of the removable drive.
            foreach (DriveInfo drive in drives)
            {
                string driveLetter = drive.RootDirectory.ToString();
                string activationsDir = Path.Combine(driveLetter, "Activations");
                if (Directory.Exists(activationsDir))
                {
                    // A removable drive with an Activations folder at its root wins over one
                    // without, regardless of drive order.
                    return driveLetter;
                }
            }

            // Otherwise, just take the first removable drive.
            foreach (DriveInfo drive in drives)
            {
                // Returns on the first iteration, which picks the first removable drive.
                return drive.RootDirectory.ToString();
            }

            // Default to desktop if there are no removable drives.
            return Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory);
        }

        public void SetActivationFileDestinationToDefault()
        {
            activationFileDestination = FTACommon.PathElementLocal.Default;
            isDownloadingForThisComputer = true;
        }

        public void SetActivationFileDestinationToDrive(string driveLetter)
        {
            // Only a bare letter such as "E" is accepted; "E:" or "E:\" throws.
            if(driveLetter.Length != 1)
            {
                throw new ArgumentException();
            }

            // For "E" this gives E:\Activations. Files are then fetched for another computer, not
            // this one.
            activationFileDestination = string.Format("{0}:\\Activations", driveLetter);
            isDownloadingForThisComputer = false;
        }

        public string GetActivationFileDestination()
        {
            return activationFileDestination;
        }

        public void OnResetActivationRequestList()
        {
            if (activationItems.Count < 1)
            {
                return;
            }

            // Zero out any query results from activationItems, and remove request objects that have no literals.
            for (int i = activationItems.Count - 1; i >= 0; --i)
            {
                // Runs backwards so RemoveAt does not shift the indices still to be visited.
                // Requests without a query error message are dropped; failed ones are kept with
                // their message cleared, so the user can correct and resend them.
                if (String.IsNullOrEmpty(activationItems[i].queryErrorMessage))
                {
                    activationItems.RemoveAt(i);
                }
                else
                {
                    activationItems[i].queryErrorMessage = String.Empty;
                }
            }
        }

        public void OnAddActivationInfoRequest()
        {
            // Update the model.
            ActRequest req = new ActRequest();
            activationItems.Add(req);

            // Update the view.
            NotificationEventArgs args = new NotificationEventArgs();
            args["ItemAdded"] = req;
            NotificationCenter.PostNotification(this, "GetActivationRowAppended", args);
        }

        public void OnRemoveActivationInfoRequest(ActRequestList objectsToRemove)
        {
            ActRequestList removed = new ActRequestList();
            foreach (ActRequest req in objectsToRemove)
            {
                // Null entries are skipped and are not reported as removed.
                if (req != null)
                {
                    activationItems.Remove(req);
                    removed.Add(req);
                }
            }

            NotificationEventArgs args = new NotificationEventArgs();
            args["ItemsRemoved"] = removed;
            NotificationCenter.PostNotification(this, "GetActivationRowsRemoved", args);
        }

        public bool OnQueryWebService()
        {
            DoQuery(activationItems);
            return querySuccess;
        }

        private delegate void QueryBackgroundTaskDelegate(ActRequestList reqList);

        private void QueryBackgroundTask(ActRequestList reqList)
        {
            // The delay in opening helps eliminate the flash when the web service returns faster than the open.
            view.ProgressFormWaitForLoad();
            try
            {
                // Reset before the call so an exception from the model leaves the result false.
                querySuccess = false;
                model.QueryActivationWS(reqList);

                int queryErrorCount = 0;
                foreach (ActRequest req in reqList)
                {
                    if (req.success != eActReqSuccess.eSUCCESS)
                    {
                        queryErrorCount++;
                        string progressText = string.Format(Strings.QueryErrorFormatString, req.serial, req.productKey, req.queryErrorMessage);
                        view.ProgressFormAddResult(progressText);
                    }
                }

                // If at least one query succeeded lets the Form know it can move forward with results.
                if (queryErrorCount < reqList.Count)
                {
                    querySuccess = true;
                }

                // Queries that failed leave labels in the UI showing what went wrong.
                if (queryErrorCount > 0)
                {
                    NotificationEventArgs args1 = new NotificationEventArgs();
                    args1["RequestList"] = reqList;
                    NotificationCenter.PostNotification(this, "QueryWSHadErrors", args1);
                }
            }
            finally
            {
                view.ProgressFormClose();
            }
        }

        private void DoQuery(ActRequestList reqList)
        {
            // An empty list opens no progress form, and querySuccess keeps its previous value.
            if (reqList.Count < 1)
            {
                return;
            }

            view.ProgressFormIndeterminateCreate(Strings.WSQueryProgress, Strings.WebServiceQueryStatus);

            // Create and schedule the background task.
            QueryBackgroundTaskDelegate f = new QueryBackgroundTaskDelegate(QueryBackgroundTask);
            IAsyncResult ar = f.BeginInvoke(reqList, null, null);

            // ProgressFormShowModal blocks until the background task closes the progress form,
            // at which point it will then return here. Then, EndInvoke blocks to wait for the
            // background task to complete.
            view.ProgressFormShowModal();
            f.EndInvoke(ar);
        }

        public ActRequestList OnGetActivationRequestList()
        {
            return activationItems;
        }
        public bool OnRequestActivationsFromWebService()
        {
            DoGetActivations(activationItems);
            return getActivationSuccess;
        }

        public List<string> OnGetActivationFileList()
        {
            return activationFileList;
        }

        private delegate void GetActivationBackgroundTaskDelegate(ActRequestList reqList);

        private void GetActivationBackgroundTask(ActRequestList reqList)
        {
            // The delay in opening helps eliminate the flash when the web service returns faster than the open.
            view.ProgressFormWaitForLoad();
            try
            {
                // For this computer an empty host ID list is passed. For another computer, the IDs
                // read from the transport file are used.
                HostIDList lclIDList = isDownloadingForThisComputer ? new HostIDList() : importedHostIDCache;
                // activationFileList is assigned by the model on the worker thread and is read by
                // OnGetActivationFileList only after EndInvoke.
                string errorResult = model.RetrieveFromActivationWS(activationFileDestination, reqList, lclIDList, out activationFileList);
                // Any non-empty error string counts as failure, even if some files were written.
                getActivationSuccess = String.IsNullOrEmpty(errorResult);

                if (!getActivationSuccess)
                {
                    view.ProgressFormAddResult(errorResult);
                    NotificationEventArgs args = new NotificationEventArgs();
                    args["RequestList"] = reqList;
                    args["ErrorResult"] = errorResult;
                    NotificationCenter.PostNotification(this, "GetActivationWSHadErrors", args);
                }
            }
            finally
            {
                view.ProgressFormClose();
            }
        }

        private void DoGetActivations(ActRequestList reqList)
        {
            // Pare the list based on the number requested
            // Note, by this point, the number requested should be > the number returned.
            var newList = new ActRequestList();
            foreach (ActRequest req in reqList)
            {
                // Only requests asking for at least one activation are fetched. If none remain,
                // getActivationSuccess keeps its previous value.
                if (req.numberRequest > 0)
                {
                    newList.Add(req);
                }
            }

            if (newList.Count < 1)
            {
                return;
            }

            // Clear out all query results. We only care about the fetch results.
            foreach (ActRequest req in newList)
            {
                // Query messages are cleared only on the requests being fetched; those with zero
                // requested keep theirs.
                req.queryErrorMessage = null;
            }

            view.ProgressFormIndeterminateCreate(Strings.WSQueryProgress, Strings.WebServiceFetchStatus);

            // Create and schedule the background task.
            GetActivationBackgroundTaskDelegate f = new GetActivationBackgroundTaskDelegate(GetActivationBackgroundTask);
            // newList holds the same request objects, so results written by the model show up in
            // activationItems.
            IAsyncResult ar = f.BeginInvoke(newList, null, null);

            // ProgressFormShowModal blocks until the background task closes the progress form,
            // at which point it will then return here. Then, EndInvoke blocks to wait for the
            // background task to complete.
            view.ProgressFormShowModal();
            f.EndInvoke(ar);
        }

        public Dictionary<string, string> MoveFileResults
        {
            get
            {
                return this.moveFileResults;
            }
        }

        public void OnMoveToDefaultFrom(string sourcePath)
        {
            // Check source precondition.
            if (Directory.Exists(sourcePath) == false) return;

            // Gather the list of .lic files in the source directory.
            List<string> fileList = new List<string>(Directory.GetFiles(sourcePath, "*.lic", SearchOption.TopDirectoryOnly));
            if (fileList.Count < 1)
            {
                return;
            }

            view.ProgressFormCreate(Strings.MovingActivationFiles);

            // Create and schedule the background task.
            FileCopyBackgroundTaskDelegate f = new FileCopyBackgroundTaskDelegate(GetNewFileMoveBackgroundTask);
            IAsyncResult ar = f.BeginInvoke(fileList, null, null);

            // ProgressFormShowModal blocks until the background task closes the progress form,
            // at which point it will then return here. Then, EndInvoke blocks to wait for the
            // background task to complete.
            view.ProgressFormShowModal();
            f.EndInvoke(ar);
        }

        private void GetNewFileMoveBackgroundTask(List<string> sourceFiles)
        {
            bool userCancel = false;

            // Cleared on the worker thread before the form loads. The dictionary is read by the UI
            // only after EndInvoke.
            moveFileResults.Clear();

            // The delay in opening helps eliminate the flash when the copy is fast.
            view.ProgressFormWaitForLoad();

            try
            {
                int itemCount = 0;
                foreach (string fileSpec in sourceFiles)
                {
                    if (userCancel == false)
                    {
                        view.ProgressFormReportProgress(String.Format(Strings.Moving, fileSpec),
                                    (itemCount * 100) / sourceFiles.Count);
                        ++itemCount;

                        try
                        {
                            string fileName = model.MoveActivationFile(Path.GetFileName(fileSpec), Path.GetDirectoryName(fileSpec), model.LocalActivationFolder);
                            // Add throws if a file name repeats. The source is a single directory
                            // listing, so names are distinct, but the moved name returned by the
                            // model is used as the key.
                            moveFileResults.Add(fileName, String.Empty);
                        }
                        catch (Exception e1)
                        {
                            view.ProgressFormAddResult(e1.Message);
                            // The failure is keyed by the source file name and the message, so the
                            // caller can list per-file errors.
                            moveFileResults.Add(Path.GetFileName(fileSpec), e1.Message);
                        }
                    }

                    // After a cancel the loop still runs to the end but skips the remaining files.
                    if (view.ProgressFormUserCanceled)
                    {
                        view.ProgressFormAddResult(Strings.CopyCanceledByUser);
                        userCancel = true;
                    }
                }
            }
            finally
            {
                view.ProgressFormClose();
            }
        }

        private string ContextToString(List<PageID> context)
        {
            List<string> contextStrings = new List<string>();
            // The context is stored innermost-first; reversing gives outermost.innermost for the
            // trace message.
            context.ForEach(pageID => contextStrings.Add(pageID.ToString()));
            contextStrings.Reverse();
            return string.Join(".", contextStrings.ToArray());
        }

        private string HelpFileNameForCulture(System.Globalization.CultureInfo culture)
        {
            // Chinese gets complicated...
            string cultureName = culture.ToString();
            // The legacy Chinese culture names are mapped to the script names used by the help
            // file names.
            if (String.Compare(cultureName, "zh-CHS", true) == 0)
            {
                cultureName = "zh-Hans";
            }
            else
                if (String.Compare(cultureName, "zh-CHT", true) == 0)
                {
                    cultureName = "zh-Hant";
                }

            // For example, fr-FR gives FTActivationManagerfr-FR.chm.
            return String.Format("FTActivationManager{0}.chm", cultureName);
        }

        private string HelpFileName
        {
            get
            {
                try
                {
                    // Loop through inheritance until we find matching foo.chm
                    for (System.Globalization.CultureInfo culture = System.Threading.Thread.CurrentThread.CurrentUICulture;
                         culture.ToString() != "";
                         culture = culture.Parent)
                    {
                        // Walks from the UI culture up through its parents (for example fr-FR,
                        // then fr) until the invariant culture, whose name is empty.
                        string fileSpec = Path.Combine(model.HelpDirectory, HelpFileNameForCulture(culture));
                        if (File.Exists(fileSpec))
                        {
                            return HelpFileNameForCulture(culture);
                        }
                    }
                }
                catch
                {
                    // Eat all exceptions in attempt to find culture specific help file.
                }

                // Ship en as default in all cases where it should be correct.
                return "FTActivationManagerEN.chm";
            }
        }

        private string HelpFile
        {
            get
            {
                return System.IO.Path.Combine(model.HelpDirectory, this.HelpFileName);
            }
        }

        public void OnHelpRequest(List<PageID> context)
        {
            // The context is ignored; general help always opens topic 109.
            view.ShowHelp(this.HelpFile, 109);
        }

        public void OnLearnMoreRequest(List<PageID> context)
        {
            bool matched = false;
            int page = 100;

            // Search up the "stack" looking for the most specific learn more page we have.

            foreach (PageID p in context)
            {
                switch (p)
                {
                    case PageID.Home:
                        page = 100;
                        matched = true;
                        break;

                    case PageID.FindAvailableActivations:
                        page = 101;
                        matched = true;
                        break;

                    case PageID.GetNewActivations:
                        page = 102;
                        matched = true;
                        break;
                    case PageID.GetNewActivationStep2:
                    case PageID.GetNewActivationStep3:
                    case PageID.GetNewActivationStep4:
                    case PageID.GetNewActivationChooseDestination:
                        page = 103;
                        matched = true;
                        break;
                    case PageID.GetNewActivationChooseInternetNearPhase:
                    case PageID.GetNewActivationGetDownloadedFilesLocation:
                    case PageID.GetNewActivationCopyFilesConfirmation:
                    case PageID.GetNewActivationStepGetHostIDFile:
                    case PageID.GetNewActivationStepGetHostIDs:
                    case PageID.GetNewActivationStepCreateHostIDFile:
                        page = 104;
                        matched = true;
                        break;
                    case PageID.GetNewActivationStepGatherInfo:
                    case PageID.GetNewActivationStepTechSupport :
                    case PageID.GetNewActivationStepManualCreate:
                        page = 105;
                        matched = true;
                        break;

                    case PageID.BorrowActivations:
                        page = 106;
                        matched = true;
                        break;
                    case PageID.BorrowSetTerm:
                        page = 108;
                        matched = true;
                        break;

                    case PageID.ReturnActivations:
                        page = 107;
                        matched = true;
                        break;

                    case PageID.Rehost:
                        page = 110;
                        matched = true;
                        break;

                    case PageID.RehostSelectActivations:
                        // The topic depends on the connection type chosen earlier. Any other value
                        // leaves matched false, and the search continues to the enclosing page.
                        switch (rehostConnectionType)
                        {
                            case ConnectionType.InternetOnThisComputer:
                                page = 111;
                                matched = true;
                                break;
                            case ConnectionType.InternetOnAnotherComputer:
                                page = 112;
                                matched = true;
                                break;
                            case ConnectionType.NoInternet:
                                page = 113;
                                matched = true;
                                break;
                        }
                        break;

                    case PageID.RehostEndInternetFail:
                    case PageID.RehostEndInternetSuccess:
                        page = 111;
                        matched = true;
                        break;
                    case PageID.RehostGetTransportFileName:
                    case PageID.RehostEndOtherInternet:
                        page = 112;
                        matched = true;
                        break;
                    case PageID.RehostEndNoInternet:
                        page = 113;
                        matched = true;
                        break;

                    case PageID.ManageServer:
                        page = 115;
                        matched = true;
                        break;
                    case PageID.CommSettings:
                        page = 116;
                        matched = true;
                        break;
                    case PageID.FileAccess:
                        page = 117;
                        matched = true;
                        break;
                    case PageID.Advanced:
                        page = 114;
                        matched = true;
                        break;
                }

                if (matched)
                {
                    break;
                }
            }

            // Unmatched contexts fall back to topic 100.
            if (!matched)
            {
                Tracer.TraceVerbose(String.Format("Couldn't locate help for context: {0}", ContextToString(context)));
            }

            view.ShowHelp(this.HelpFile, page);
        }

        public void OnFeatureRefreshRequested()
        {
            // The lists are cleared only when the model reports that a refresh actually started;
            // otherwise the current contents stay on screen.
            if (model.RefreshFeatureListAsync())
            {
                featureListOnBorrowPage.Clear();
                featureListOnFindAvailablePage.Clear();
            }
        }

        private void OnRefreshFeatureListBegin(object sender, ProgressChangedEventArgs eventArgs)
        {
            // A fresh list is created per refresh; the progress handler adds to it and the
            // completion handlers hand it to the view.
            borrowedFeatures = new List<FeatureInfo>();
            view.SetBorrowedFeatures(borrowedFeatures);
            view.SetRefreshFeaturesEnabled(false);
            // Updates are batched between Begin and EndUpdates in OnRefreshFeatureListCompleted.
            // The two must stay paired.
            featureListOnBorrowPage.BeginUpdates();
            featureListOnFindAvailablePage.BeginUpdates();
            NotificationCenter.PostNotification(this, "FeatureListRefreshBegin");
        }

        private void OnRefreshFeatureListChanged(object sender, FeatureEventArgs eventArgs)
        {
            // Isolate new FeatureInfo.
            List<FeatureInfo> newFeatures = eventArgs.Features;

            // Each new FeatureInfo is either a new element of the list we're building (first of its
            // name encountered) which merits adding to the list, or a repeat of a name in the flow
            // already encountered, which will either be discarded or replace the element in the list.
            // The discard or replace decision is made based upon server proximity with replacement
            // always favoring a local server.
            foreach (FeatureInfo info in newFeatures)
            {
                // Print an insight spew when we do something
                if (info.IsNodeLocked && info.IsServedRemotely)
                {
                    // Node-locked features served from a remote server are dropped from all lists,
                    // including the borrowed list.
                    Tracer.TraceVerbose("Activation \"{0}\" not listed because it is node locked on remote server \"{1}\".",
                                         info.FeatureName, info.Server);
                    continue;
                }

                // Only borrowed features that have not expired are shown as borrowed.
                if (info.IsBorrowed && !info.IsExpired)
                {
                    borrowedFeatures.Add(info);
                }

                if (info.IsBorrowable)
                {
                    // The borrow page merges entries with EqualForBorrow, while the find page uses
                    // its default match.
                    featureListOnBorrowPage.UpdateWithPredicate(info, info.EqualForBorrow);
                }

                featureListOnFindAvailablePage.Update(info);
            }

            NotificationEventArgs args = new NotificationEventArgs();
            args["PercentDone"] = eventArgs.ProgressPercentage;
            NotificationCenter.PostNotification(this, "FeatureListRefreshUpdate", args);
        }
        private void OnRefreshFeatureListCompleted(object sender, RefreshFeatureListCompletedEventArgs eventArgs)
        {
            // The view model will compare with the previous borrowed features, set an appropriate
            // shift command to invoke later in the view to restore the page, and then reset the
            // contents with the newly borrowed and newly available features.
            view.SetBorrowedFeatures(borrowedFeatures);

            // Model has completed adding/updating features. End the update on the page models.
            featureListOnBorrowPage.EndUpdates();
            featureListOnFindAvailablePage.EndUpdates();

            // Done refreshing models; views can now reflect updated contents.
            view.SetRefreshFeaturesEnabled(true);

            NotificationCenter.PostNotification(this, "FeatureListRefreshEnd");
        }

        private void OnRefreshBorrowListCompleted(object sender, ProgressChangedEventArgs eventArgs)
        {
            view.SetBorrowedFeatures(borrowedFeatures);

            NotificationCenter.PostNotification(this, "BorrowListRefreshEnd");
        }

        public HostIDInfo HostIDInfoForText(string hostIDText)
        {
            // Local host IDs are searched first, so a duplicate in both lists resolves to the
            // local one. Null means no match.
            foreach (HostIDInfo info in localHostIDCache)
            {
                if (info.IsDuplicateOf(hostIDText))
                {
                    return info;
                }
            }

            foreach (HostIDInfo info in importedHostIDCache)
            {
                if (info.IsDuplicateOf(hostIDText))
                {
                    return info;
                }
            }

            return null;
        }

        private void PostHostIDUpdateNotification()
        {
            NotificationEventArgs args = new NotificationEventArgs();
            args["LocalHostIDs"] = localHostIDCache;
            args["ImportedHostIDs"] = importedHostIDCache;
            NotificationCenter.PostNotification(this, "HostIDsUpdated", args);
        }

        public void OnSetHostIDTransportFileName(string fileName)
        {
            hostIDFileName = fileName;
        }
        public void OnSetHostIDTransportFilePath(string filePath)
        {
            hostIDFilePath = filePath;
        }

        public HostIDList OnReadHostIDFile(bool errorOnNotFound)
        {
            // A missing transport file is only an error when the caller asks for it.
            string fileSpec = Path.Combine(hostIDFilePath, hostIDFileName);
            // With errorOnNotFound true, a missing file is passed to TransportFile so that it
            // raises the error. Otherwise a missing file just empties the imported cache.
            if (errorOnNotFound || File.Exists(fileSpec))
            {
                // This takes care of throwing exceptions and whatnot.
                TransportFile transportFile = new TransportFile(fileSpec);
                transportFile.Read();
                importedHostIDCache = transportFile.HostIDList;
            }
            else
            {
                // No imported host IDs will be retrieved.
                importedHostIDCache = new HostIDList();
            }

            // Posted on every read, including when the cache was emptied.
            PostHostIDUpdateNotification();

            return importedHostIDCache;
        }

        public void OnWriteHostIDFile(HostIDList list)
        {
            string fileSpec = Path.Combine(hostIDFilePath, hostIDFileName);
            TransportFile transportFile = new TransportFile(fileSpec);
            // The file is read before writing, so existing host IDs are kept and the new ones
            // appended. Duplicates are not filtered here.
            transportFile.Read();
            foreach (HostIDInfo info in list)
            {
                transportFile.HostIDList.Add(info);
            }
            transportFile.Write();
        }

        public void OnBrowseHostIDFileDirectory(IWin32Window parentForm)
        {
            OnBrowseDirectory(parentForm, hostIDFilePath);
        }

        public string OnGetHostIDFileSpec()
        {
            return Path.Combine(hostIDFilePath, hostIDFileName);
        }

        public void OnHostIDRefreshRequest()
        {
            localHostIDCache = model.GetHostIDs();

            PostHostIDUpdateNotification();
        }




        public ManualActivationInfo OnCreateManualActivationRequest()
        {
            return model.CreateManualActivationInfo();
        }

        public void OnManualActivationInfoUpdated(ManualActivationInfo info)
        {
            // Make sure things are well... this causes undo-able updating (or doesn't) though that's what's going
            // to happen so better to do it here in the presentation layer than in the data layer.
            string error = string.Empty;
            // Checks run in this fixed order and only the first failure is reported. An empty
            // error string means the info passed every check.
            if (!info.IsSerialNumberOk)
            {
                error = Strings.ManualActivationSerialNumberError;
            }
            else if (!info.IsActivationNameOk)
            {
                error = Strings.ManualActivationFeatureNameError;
            }
            else if (!info.IsVersionOk)
            {
                error = Strings.ManualActivationVersionError;
            }
            else if (!info.IsPreviousVersionOk)
            {
                error = Strings.ManualActivationPreviousVersionError;
            }
            else if (!info.IsNumberOfActivationsOk)
            {
                error = Strings.ManualActivationQuantityError;
            }
            else if (!info.IsSignatureOk)
            {
                error = Strings.ManualActivationSignatureError;
            }
            else if (!info.IsMaxBorrowDaysOk)
            {
                error = Strings.ManualActivationBorrowDaysError;
            }
            else if (!info.IsExpirationDateOk)
            {
                error = Strings.ManualActivationExpirationError;
            }
            else if (!info.IsStartDateOk)
            {
                error = Strings.ManualActivationStartError;
            }
            else if (!info.IsBundleComponentsOk)
            {
                error = Strings.ManualActivationBundleComponentsError;
            }
            else if (!info.IsBundleOptionsOk)
            {
                error = Strings.ManualActivationBundleOptionsError;
            }
            else if (!info.IsBundleSignatureOk)
            {
                error = Strings.ManualActivationBundleSignatureError;
            }

            NotificationEventArgs args = new NotificationEventArgs();
            args["Error"] = error;
            args["Info"] = info;
            NotificationCenter.PostNotification(this, "ManualActivationUpdate", args);
        }

        public string OnManualActivationCommit(ManualActivationInfo info)
        {
            string error = model.WriteActivationFile(info);
            // The notification is posted only on success; the error string is returned either way.
            if (String.IsNullOrEmpty(error))
            {
                NotificationEventArgs args = new NotificationEventArgs();
                args["Info"] = info;
                NotificationCenter.PostNotification(this, "ManualActivationFileWritten", args);
            }
            return error;
        }

        public void OnSetRehostConnectionType(ConnectionType connectionType)
        {
            rehostConnectionType = connectionType;
        }

        public ConnectionType OnGetRehostConnectionType()
        {
            return rehostConnectionType;
        }

        public RehostList OnGetRehostListFromActivationFiles()
        {
            return RehostList.CreateFromActivationFiles(RehostPath());
        }

        private List<string> RehostPath()
        {
            FTACommon.PathList p = model.GetSearchPathCopy();
            return p.LocalPathForRehost(); 
        }

        public RehostResult OnRehost(IWin32Window parentForm, RehostList rehostList)
        {
            errorMessageFromBackgroundRehost = null;

           // The model will take care of filtering out the unselected entitlements; not necessary.

            // First, we need to filter out any deleted entries from the listing.
            RehostList selectedList = new RehostList();
            // Deleted entries are left out of the list shown for confirmation.
            foreach (RehostInfo info in rehostList)
            {
                if (info.HasBeenDeleted == false)
                {
                    selectedList.Add(info);
                }
            }

            // Throw up a modal dialog and check whether the selected items make sense to the user for deletion.
            if (selectedList.Count > 0)
            {
                Form f = new FTAManager.View.DialogConfirmRehost(selectedList);
                // Cancelling the confirmation leaves the rehost state unchanged and asks the page
                // to retry.
                if (DialogResult.OK != f.ShowDialog(parentForm))
                {
                    return new RehostResult(RehostResultCode.FailAndRetry);
                }
            }

            // The full list is kept as the result, including entries that were already deleted, so
            // OnGetRehostResults and the transport update see every entry.
            rehostResultList = rehostList;

            // Regardless of connection type, update the activation files locally.

            switch (rehostConnectionType)
            {
                case ConnectionType.InternetOnThisComputer:
                    // Like the other paths, only the entries not yet deleted are passed to the deletion.
                    DoRehostDeletion(selectedList);
                    // The error is set by the worker thread and is read only after
                    // DoRehostDeletion has returned from EndInvoke.
                    if (!String.IsNullOrEmpty(errorMessageFromBackgroundRehost))
                    {
                        return new RehostResult(RehostResultCode.FailButContinue, errorMessageFromBackgroundRehost);
                    }
                    break;

                case ConnectionType.InternetOnAnotherComputer:
                    DoRehostDeletion(selectedList);
                    // The local deletion has already happened when the transport update runs.
                    // Failing to update only asks for a retry.
                    if (OnUpdateRehostDataInTransportFile(parentForm) == false)
                    {
                        return new RehostResult(RehostResultCode.FailAndRetry);
                    }
                    break;

                case ConnectionType.NoInternet:
                    DoRehostDeletion(selectedList);
                    break;

                default: break;
            }

            return new RehostResult(RehostResultCode.Success);
        }

        public bool OnUpdateRehostDataInTransportFile(IWin32Window parentForm)
        {
            bool result = true;

            // There's an important user experience decision here of what to do if update fails. We retry.
            while (true)
            {
                try
                {
                    TransportFile transportFile = new TransportFile(rehostFileSpec);

                    // Reading first keeps any rehost entries already in the file; entries deleted
                    // in this run are appended.
                    transportFile.Read();

                    foreach (RehostInfo info in rehostResultList)
                    {
                        if (info.HasBeenDeleted)
                        {
                            transportFile.RehostList.Add(info);
                        }
                    }

                    transportFile.Write();
                    break;
                }
                catch (TransportFileException e)
                {
                    if (DialogResult.Retry != MessageBox.Show(parentForm, e.Message, Strings.CaptionTransportFileError, 
                                                              MessageBoxButtons.RetryCancel, MessageBoxIcon.Error,
                                                              MessageBoxDefaultButton.Button1))
                    {
                        result = false;
                        break;
                    }
                }
            }

            return result;
        }

        public void OnResetRehost()
        {
            rehostResultList = null;
            rehostImportFiles.Clear();
        }

        public RehostList OnGetRehostResults()
        {
            return rehostResultList;
        }

        public string OnGetRehostTransportFile()
        {
            // We need a default for entering into the page, and that should be the desktop.
            if (string.IsNullOrEmpty(rehostFileSpec))
            {
                string path = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory);
                rehostFileSpec = System.IO.Path.Combine(path, Strings.DefaultTransportFileName);
            }

            return rehostFileSpec;
        }

        public void OnSetRehostTransportFile(string fileSpec)
        {
            rehostFileSpec = fileSpec;
        }

        private delegate void RehostDeletionBackgroundTaskDelegate(RehostList list);

        private void RehostDeletionBackgroundTask(RehostList list)
        {
            // The delay in opening helps eliminate the flash when the web service returns faster than the open.
            view.ProgressFormWaitForLoad();
            try
            {
                // It's important to allow for the cancel even with the web service approach. After a call to
                // OnProgressFormUserCanceled, a hint to the model needs to be provided or else the call to
                // WebServiceRehost may continue without error. Also, the presence of the modal progress box
                // means the UI therefore calls back with the condition of the flag.
                if (ConnectionType.InternetOnThisComputer == rehostConnectionType)     // Use web service
                {
                    RehostWithInternet(list);
                }
                else
                {
                    RehostWithoutInternet(list);
                }
            }
            finally
            {
                view.ProgressFormClose();
            }
        }

        private void RehostWithInternet(RehostList list)
        {
            List<string> pathList = RehostPath();

            foreach (RehostInfo info in list)
            {
                // Rehost codes are generated before the web service call, which sends them.
                info.GenerateRehostCode();
            }

            errorMessageFromBackgroundRehost = model.RehostViaActivationWS(list);

            // A service-level error skips all local deletions. Otherwise only entries without
            // their own error are deleted from the files.
            if (String.IsNullOrEmpty(errorMessageFromBackgroundRehost))
            {
                foreach (RehostInfo info in list)
                {
                    if (String.IsNullOrEmpty(info.Error))
                    {
                        try
                        {
                            info.DeleteFromActivationFiles(pathList);
                            info.LogAuditSuccess();
                        }
                        catch (Exception e1)
                        {
                            // A local delete failure is swallowed and logged nowhere else, so the
                            // remaining entries are still processed.
                            ExceptionManagement.ExceptionManager.SwallowException(e1);
                        }
                    }
                }
            }
        }

        private void RehostWithoutInternet(RehostList list)
        {
            List<string> pathList = RehostPath();

            int itemCount = 1;
            foreach (RehostInfo info in list)
            {
                // For no-connect rehost, local events are timely and the progress box needs content 
                // in the upper text label. For the internet cases, it needs content in lower label.
                string progressString = String.Format(Strings.RehostSummary,
                                                      info.ProductName, info.SerialNumber,
                                                      info.HostID);

                try
                {
                    // Progress counts from 1, so the last item reports 100.
                    int progress = (itemCount * 100) / list.Count;
                    ++itemCount;

                    // For item count advance inside try block, subsequent exceptions caught.
                    view.ProgressFormReportProgress(progressString, progress);

                    if (view.ProgressFormUserCanceled)
                    {
                        // After a cancel, each remaining entry is marked cancelled and reported,
                        // not deleted.
                        info.UserCancel();
                        view.ProgressFormAddResult(String.Format("{0}: {1}", progressString, info.Error));
                        continue;
                    }

                    // Delete old entry always, even if there was an error when trying to generate a new rehost
                    // code. Stop a smart user from gaming the system by providing host IDs that do cause an
                    // error when creating the new rehost.
                    info.DeleteFromActivationFiles(pathList);

                    // A rehost code is generated and audited only when the delete left no error on
                    // the entry.
                    if (String.IsNullOrEmpty(info.Error))
                    {
                        info.GenerateRehostCode();
                        info.LogAuditSuccess();
                    }
                }
                catch (Exception e1)
                {
                    view.ProgressFormAddResult(String.Format("{0}: {1}", progressString, e1.Message));
                    ExceptionManagement.ExceptionManager.SwallowException(e1);
                }
            }
        }

        private void DoRehostDeletion(RehostList list)
        {
            if (list.Count < 1)
            {
                return;
            }

            // Web service rehost uses an indeterminate bar; local rehost reports per item.
            if (ConnectionType.InternetOnThisComputer == rehostConnectionType)
            {
                view.ProgressFormIndeterminateCreate(Strings.WSQueryProgress, Strings.WebServiceRehostStatus);
            }
            else
            {
                view.ProgressFormCreate(Strings.RehostDeletionProgress);
            }

            // Create and schedule the background task.
            RehostDeletionBackgroundTaskDelegate f = new RehostDeletionBackgroundTaskDelegate(RehostDeletionBackgroundTask);
            IAsyncResult ar = f.BeginInvoke(list, null, null);

            // ProgressFormShowModal blocks until the background task closes the progress form,
            // at which point it will then return here. Then, EndInvoke blocks to wait for the
            // background task to complete.
            view.ProgressFormShowModal();
            f.EndInvoke(ar);
        }

        public void OnFeatureReturnRequested(System.Collections.Generic.List<FeatureInfo> features)
        {
            DoReturns(features);
            OnFeatureRefreshRequested();
        }

        public List<FeatureInfo> OnGetSuccessfulReturns()
        {
            return successfulReturns;
        }

        private void ReturnFeatureWithRetries(FeatureInfo feature)
        {
            int attempts = 0;
            while (true)
            {
                try
                {
                    model.ReturnFeature(feature);
                    break;
                }
                catch (Exception e)
                {
                    // Same retry rule as borrowing: the first call plus ReturnRetries retries,
                    // stopping at once on cancel.
                    if (view.ProgressFormUserCanceled || attempts >= Singleton<UserPreference>.SharedInstance.ReturnRetries)
                    {
                        throw e;
                    }

                    // Retry.
                    ++attempts;
                    System.Threading.Thread.Sleep(Singleton<UserPreference>.SharedInstance.ReturnRetryDelay);
                    if (view.ProgressFormUserCanceled)
                    {
                        throw e;
                    }
                }
            }
        }

        private delegate void ReturnBackgroundTaskDelegate(List<FeatureInfo> borrows);

        private void ReturnBackgroundTask(List<FeatureInfo> borrows)
        {
            view.ProgressFormWaitForLoad();
            try
            {
                int itemCount = 1;
                // Replaced each run, so it holds only this run's returns.
                successfulReturns = new List<FeatureInfo>();
                foreach (FeatureInfo f in borrows)
                {
                    try
                    {
                        if (view.ProgressFormUserCanceled)
                        {
                            break;
                        }

                        int progress = itemCount * 100 / borrows.Count;
                        ++itemCount;
                        string progressText = String.Format(Strings.ReturnProgressDetail, f.FeatureName);
                        view.ProgressFormReportProgress(progressText, progress);
                        ReturnFeatureWithRetries(f);
                        successfulReturns.Add(f);
                    }
                    catch (Exception e)
                    {
                        // Unnamed failures are labelled with a localized "unknown" here, where
                        // borrowing uses an empty name.
                        string name = Strings.LowercaseUnknown;
                        if (f != null && f.FeatureName != null)
                        {
                            name = f.FeatureName;
                        }
                        string details = String.Format("{0}: {1}", name, e.Message);
                        view.ProgressFormAddResult(details);
                        ExceptionManagement.ExceptionManager.SwallowException(e);
                    }
                }
            }
            finally
            {
                view.ProgressFormClose();
            }
        }

        private void DoReturns(List<FeatureInfo> borrows)
        {
            if (borrows.Count < 1)
            {
                return;
            }

            view.ProgressFormCreate(Strings.ReturnProgress);

            // Create and schedule the background task.
            ReturnBackgroundTaskDelegate f = new ReturnBackgroundTaskDelegate(ReturnBackgroundTask);
            IAsyncResult ar = f.BeginInvoke(borrows, null, null);

            // ProgressFormShowModal blocks until the background task closes the progress form,
            // at which point it will then return here. Then, EndInvoke blocks to wait for the
            // background task to complete.
            view.ProgressFormShowModal();
            f.EndInvoke(ar);
        }

        private delegate void FileCopyBackgroundTaskDelegate(List<string> sourceFiles);

        private void FileCopyBackgroundTask(List<string> sourceFiles)
        {
            bool userCancel = false;

            // The delay in opening helps eliminate the flash when the copy is fast.
            view.ProgressFormWaitForLoad();

            try
            {
                int itemCount = 0;
                foreach (string fileSpec in sourceFiles)
                {
                    if (userCancel == true)
                    {
                        // After a cancel, the folders of files not copied are kept in the search
                        // path so their activations stay reachable.
                        this.serverPathElementsToKeep.Add(Path.GetDirectoryName(fileSpec));
                        continue;
                    }

                    view.ProgressFormReportProgress(String.Format(Strings.Copying, fileSpec),
                                (itemCount * 100) / sourceFiles.Count);
                    ++itemCount;

                    try
                    {
                        model.CopyActivationFile(Path.GetFileName(fileSpec), Path.GetDirectoryName(fileSpec),
                                                 model.LocalActivationFolder);
                    }
                    // Soft error; can't go to server element now until intent is persistent. Continue on and save
                    // files will invoke one of the copyToDefault gestures.
                    catch (Exception e1)
                    {
                        view.ProgressFormAddResult(e1.Message);
                        // A failed copy also keeps its source folder, so the folder is not dropped
                        // from the search path.
                        this.serverPathElementsToKeep.Add(Path.GetDirectoryName(fileSpec));
                    }

                    // To be safe in case an extremely large number of activation files exist.
                    if (view.ProgressFormUserCanceled)
                    {
                        view.ProgressFormAddResult(Strings.CopyCanceledByUser);
                        userCancel = true;
                    }
                }
            }
            finally
            {
                view.ProgressFormClose();
            }
        }

        private void OnClientSearchPathChanged(object sender, EventArgs e)
        {
            NotificationEventArgs args = new NotificationEventArgs();
            args["SearchPath"] = model.GetSearchPathCopy();
            NotificationCenter.PostNotification(this, "SearchPathDidChange", args);
        }

        public FTACommon.PathList SearchPath
        {
            get
            {
                return model.GetSearchPathCopy();
            }
        }

        public void SaveSearchPath(FTACommon.PathList searchPath)
        {
            model.WriteSearchPath(searchPath);
        }

        public void OnMergeLocalPathsToDefault()
        {
            // Seeded with the local activation folder so it is never removed below.
            // FileCopyBackgroundTask adds folders that must stay.
            serverPathElementsToKeep = new Set<String>(new String[] { model.LocalActivationFolder });

            List<String> localFolders = new List<String>();
            FTACommon.PathList searchPath = SearchPath;
            foreach (FTACommon.PathElement element in searchPath)
            {
                if (element is FTACommon.PathElementLocal)
                {
                    localFolders.Add(element.Text);
                }
            }

            List<String> fileList = new List<String>();

            // Gather a combined list of the activation files in all the search path folders. The IO
            // occurs on the main thread because it might be slow (file server), and we want to provide
            // the end user with visual feedback in case it takes a long time. Show the visual feedback
            // after we see we have work to do.

            foreach (String folder in localFolders)
            {
                // Skip move operation on profile folder, later delete .
                if (FTACommon.PathElementLocal.IsLocalDefaultPath(folder) == false)
                {
                    // FTA sets the subdirectory.
                    List<String> actFiles = model.GetActivationFilesAtPath(folder);
                    foreach (String actFile in actFiles)
                    {
                        fileList.Add(System.IO.Path.Combine(folder, actFile));
                    }
                }
            }

            // Do the move operation in a background thread.
            if (fileList.Count > 0)
            {
                view.ProgressFormCreate(Strings.CopyingActivationFiles);

                // Create and schedule the background task.
                FileCopyBackgroundTaskDelegate f = new FileCopyBackgroundTaskDelegate(FileCopyBackgroundTask);
                IAsyncResult ar = f.BeginInvoke(fileList, null, null);

                // ProgressFormShowModal blocks until the background task closes the progress form,
                // at which point it will then return here. Then, EndInvoke blocks to wait for the
                // background task to complete.
                view.ProgressFormShowModal();
                f.EndInvoke(ar);
            }

            // Exceptions from move operation:

            // Target already exists (can't move)
            // All files in use (can't move, can't delete)
            // Some files in use (retry file moves, try path deletion again)

            // For all path elements that failed to be deleted, reinsert at index 0 in the list.
            // New (remote) path element will already be present in the list.

            foreach (String path in localFolders)
            {
                // Don't add profile folder, deletion already occurs when user clicks go to server.
                bool ignore = false;

                foreach (String localPath in serverPathElementsToKeep)
                {
                    // Equivalence is used, not string equality, so different spellings of the same
                    // folder are still kept.
                    if (FTACommon.PathElementLocal.IsEquivalentDestination(path, localPath))
                    {
                        ignore = true;
                        break;
                    }
                }

                // Delete path from pathlist, so the page refreshes with the local path removed.
                if (ignore == false)
                {
                    FTACommon.PathList list = searchPath;
                    // Find may return null if no element is equivalent, and Remove is then called
                    // with null.
                    FTACommon.PathElement element = list.Find(delegate(FTACommon.PathElement el)
                    {
                        return el.EquivalentDestination(path);
                    });
                    searchPath.Remove(element);
                }
            }

            // Save search path with profile folder present, but not local machine folders.
            SaveSearchPath(searchPath);
        }

        public ServerStatus OnServerGetStatus()
        {
            return model.GetServerStatus();
        }

        public void OnServerStartRequested()
        {
            model.ServerStartAsync();
        }

        public void OnServerStopRequested()
        {
            model.ServerStopAsync();
        }

        public void OnServerRefreshRequested()
        {
            model.ServerRefreshAsync();
        }

        public void SetModel(IToolModel model)
        {
            if (model == null)
            {
                // Both setters reject null before anything is wired, so the handlers never see a
                // null model or view.
                throw new NullReferenceException("Attempt to create Presenter with null Model object.");
            }

            this.model = model;
            // Handlers are added on each call and never removed; calling SetModel twice delivers
            // every event twice.
            model.RefreshFeatureListBegin += OnRefreshFeatureListBegin;
            model.RefreshFeatureListProgressChanged += OnRefreshFeatureListChanged;
            model.RefreshFeatureListCompleted += OnRefreshFeatureListCompleted;
            model.RefreshBorrowListCompleted += OnRefreshBorrowListCompleted;
            model.SearchPathChanged += OnClientSearchPathChanged;
        }

        public void SetView(IView view)
        {
            if (view == null)
            {
                throw new NullReferenceException("Attempt to create Presenter with null View object.");
            }

            this.view = view;

            // The page models bind to the view's lists, so SetView must run before any feature
            // refresh event arrives.
            featureListOnBorrowPage = new ListPresentationModel<FeatureInfo, FeatureInfo.SortOrder>(view.ListBorrow, FeatureInfo.SortOrder.ScaleCountAsc);
            featureListOnFindAvailablePage = new ListPresentationModel<FeatureInfo, FeatureInfo.SortOrder>(view.ListFindActivations, FeatureInfo.SortOrder.ScaleCountAsc);
        }

        public void OnNavigationRequest(PageID pageID)
        {
            view.NavigateToPage(pageID);
        }

        public string LocalActivationFolder
        {
            get
            {
                return model.LocalActivationFolder;
            }
        }

        public string FTACoreVersion
        {
            get
            {
                return model.FTACoreVersion;
            }
        }
        public string FTABoostVersion
        {
            get
            {
                return model.FTABoostVersion;
            }
        }
        public string FLEXnetVersion
        {
            get
            {
                return model.FLEXnetVersion;
            }
        }

        public void OnBrowseActivationDirectory(IWin32Window parentForm)
        {
            string folder = LocalActivationFolder;
            OnBrowseDirectory(parentForm, folder);
        }

        public void OnBrowseDirectory(IWin32Window parentForm, string folder)
        {
            LaunchProcess(parentForm, "Explorer.exe", folder, null);
        }

        private void EditTextFile(IWin32Window parentForm, string fileSpec)
        {
            string file = Path.GetFileName(fileSpec);
            string folder = Path.GetDirectoryName(fileSpec);
            LaunchProcess(parentForm, Notepad, folder, file);
        }

        public void OnEditTextFile(IWin32Window parentForm, string relativeFolder, string file)
        {
            string folder = LocalActivationFolder;

            if (!String.IsNullOrEmpty(relativeFolder))
            {
                folder = Path.Combine(LocalActivationFolder, relativeFolder);
            }

            LaunchProcess(parentForm, Notepad, folder, file);
        }

        public void OnEditLogFile(IWin32Window parentForm)
        {
            EditTextFile(parentForm, model.LogFile);
        }

        // This is a highly machine-environment specific piece of code so isn't helping unit testing as compared to other functions...
        private void LaunchProcess(IWin32Window parentForm, string executable, string folderArg, string fileArg)
        {
            // Checked before starting, because Explorer silently ignores a folder that does not
            // exist and Notepad would report a missing file instead.
            if (!Directory.Exists(folderArg))
            {
                MessageBox.Show(parentForm, Strings.CantFindFolder,
                                Strings.CaptionCantBrowse, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            string arg;

            if (String.IsNullOrEmpty(fileArg))
            {
                // Just browse the path.
                arg = folderArg;
            }
            else
            {
                arg = Path.Combine(folderArg, fileArg);
            }

            Process p = new Process();
            p.StartInfo.FileName = executable;
            // The argument is not quoted, so a path with spaces reaches the program as separate
            // arguments.
            p.StartInfo.Arguments = arg;

            try
            {
                // Start failures are shown to the user and not rethrown.
                p.Start();
            }
            catch (Exception e)
            {
                MessageBox.Show(parentForm, e.Message, Strings.CaptionCantBrowse, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            // If the path exists but has no files or subdirectories, Explorer.exe just ignores the command.
        }
        #endregion
    }
}
