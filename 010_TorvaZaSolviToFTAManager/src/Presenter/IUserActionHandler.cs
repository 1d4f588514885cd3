using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TorvaZa.SolviTo.FTACore;

namespace TorvaZa.SolviTo.FTAManager.Presenter
{
    /// <summary>
    /// What the pages and dialogs ask of the Presenter.
    /// </summary>
    public interface IUserActionHandler
    {
        // Borrow
        List<FeatureInfo> OnGetSuccessfulBorrows();
        void OnSetBorrows(IWin32Window parentForm, List<FeatureInfo> list);
        int OnGetMaxBorrowHours();
        int GetHoursToExpiry(DateTime? date);
        int OnGetBorrowHours();
        void OnSetBorrowHours(int value);
        void OnFeatureBorrowRequested();

        // Get new activations
        bool IsDownloadingForThisComputer { get; }
        string GetDefaultHostIDFileLocation();
        void SetActivationFileDestinationToDefault();
        void SetActivationFileDestinationToDrive(string driveLetter);
        string GetActivationFileDestination();
        void OnResetActivationRequestList();
        void OnAddActivationInfoRequest();
        void OnRemoveActivationInfoRequest(ActRequestList objectsToRemove);
        bool OnQueryWebService();
        ActRequestList OnGetActivationRequestList();
        bool OnRequestActivationsFromWebService();
        List<string> OnGetActivationFileList();
        Dictionary<string, string> MoveFileResults { get; }
        void OnMoveToDefaultFrom(string sourcePath);

        // Help
        void OnHelpRequest(List<PageID> context);
        void OnLearnMoreRequest(List<PageID> context);

        void OnFeatureRefreshRequested();

        // Host IDs
        HostIDInfo HostIDInfoForText(string hostIDText);
        void OnSetHostIDTransportFileName(string fileName);
        void OnSetHostIDTransportFilePath(string filePath);
        HostIDList OnReadHostIDFile(bool errorOnNotFound);
        void OnWriteHostIDFile(HostIDList list);
        void OnBrowseHostIDFileDirectory(IWin32Window parentForm);
        string OnGetHostIDFileSpec();
        void OnHostIDRefreshRequest();

        // Manual activation
        ManualActivationInfo OnCreateManualActivationRequest();
        void OnManualActivationInfoUpdated(ManualActivationInfo info);
        string OnManualActivationCommit(ManualActivationInfo info);

        // Rehost
        void OnSetRehostConnectionType(ConnectionType connectionType);
        ConnectionType OnGetRehostConnectionType();
        RehostList OnGetRehostListFromActivationFiles();
        RehostResult OnRehost(IWin32Window parentForm, RehostList rehostList);
        bool OnUpdateRehostDataInTransportFile(IWin32Window parentForm);
        void OnResetRehost();
        RehostList OnGetRehostResults();
        string OnGetRehostTransportFile();
        void OnSetRehostTransportFile(string fileSpec);

        // Return
        void OnFeatureReturnRequested(List<FeatureInfo> features);
        List<FeatureInfo> OnGetSuccessfulReturns();

        // Search path
        FTACommon.PathList SearchPath { get; }
        void SaveSearchPath(FTACommon.PathList searchPath);
        void OnMergeLocalPathsToDefault();

        // Licence server
        ServerStatus OnServerGetStatus();
        void OnServerStartRequested();
        void OnServerStopRequested();
        void OnServerRefreshRequested();

        void OnNavigationRequest(PageID pageID);

        string LocalActivationFolder { get; }
        string FTACoreVersion { get; }
        string FTABoostVersion { get; }
        string FLEXnetVersion { get; }

        // Files and folders
        void OnBrowseActivationDirectory(IWin32Window parentForm);
        void OnBrowseDirectory(IWin32Window parentForm, string folder);
        void OnEditTextFile(IWin32Window parentForm, string relativeFolder, string file);
        void OnEditLogFile(IWin32Window parentForm);
    }
}
