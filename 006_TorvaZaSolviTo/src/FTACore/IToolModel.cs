/*
 * Declares everything the manager's Presenter asks of the Model: versions and folders, the search
 * path, activation files, the activation web service, feature borrowing and the feature-list
 * refresh, server control, host IDs and manual activation. Its refresh events, server, host ID and
 * manual activation members have the same signatures as IAdapter's. The search path, activation
 * file and web service members exist only here.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using TorvaZa.SolviTo.FTACommon;

namespace TorvaZa.SolviTo.FTACore
{
    /// <summary>
    /// The Model as the manager's Presenter sees it.
    /// </summary>
    public interface IToolModel
    {
        string FTACoreVersion { get; }
        string FTABoostVersion { get; }
        string FLEXnetVersion { get; }
        string LocalActivationFolder { get; }
        string HelpDirectory { get; }
        string LogFile { get; }

        /// <summary>
        /// Readers take the path with GetSearchPathCopy and change it with WriteSearchPath.
        /// </summary>
        event EventHandler<EventArgs> SearchPathChanged;
        PathList GetSearchPathCopy();
        void WriteSearchPath(PathList pathList);

        List<string> GetActivationFilesAtPath(string path);
        string CopyActivationFile(string fileName, string fromPath, string toPath);
        string MoveActivationFile(string fileName, string fromPath, string toPath);

        void QueryActivationWS(ActRequestList reqList);
        /// <summary>
        /// Besides its string result, it hands back a list of strings through fileList.
        /// </summary>
        string RetrieveFromActivationWS(string destination, ActRequestList reqList, HostIDList hostIDList, out List<string> fileList);
        string RehostViaActivationWS(RehostList rehostList);

        void BorrowFeature(FeatureInfo feature, BorrowParameters borrowParameters);
        void ReturnFeature(FeatureInfo feature);
        bool RefreshFeatureListAsync();
        event EventHandler<ProgressChangedEventArgs> RefreshFeatureListBegin;
        event EventHandler<FeatureEventArgs> RefreshFeatureListProgressChanged;
        event EventHandler<RefreshFeatureListCompletedEventArgs> RefreshFeatureListCompleted;
        event EventHandler<ProgressChangedEventArgs> RefreshBorrowListCompleted;

        ServerStatus GetServerStatus();
        bool ServerStartAsync();
        bool ServerStopAsync();
        bool ServerRefreshAsync();

        HostIDList GetHostIDs();

        ManualActivationInfo CreateManualActivationInfo();
        string WriteActivationFile(ManualActivationInfo info);
    }
}
