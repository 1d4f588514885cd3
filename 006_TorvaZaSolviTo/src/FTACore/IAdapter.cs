/*
 * Declares the licensing middleware calls the Model makes: borrowing and returning features, an
 * asynchronous feature-list refresh reported through four events, host IDs, server control and
 * manual activation files. IToolModel exposes most of the same members to the Presenter.
 */
using System;
using System.ComponentModel;

namespace TorvaZa.SolviTo.FTACore
{
    /// <summary>
    /// The licensing middleware the Model works through (the FLEXnet adapter; a replacement in a
    /// unit test).
    /// </summary>
    interface IAdapter
    {
        string FLEXnetVersion { get; }
        string FTABoostVersion { get; }

        /// <summary>
        /// The borrow period is given as days plus hours, next to a date and the client search
        /// path.
        /// </summary>
        void Borrow(string feature, string productName, string version, string serialNumber, DateTime dateTime, int days, int hours, string clientSearchPath);
        void Return(string feature, string serialNumber, string version, bool returnAsUser, string clientSearchPath);

        bool RefreshFeatureListAsync();
        void RefreshFeatureListAsyncCancel();
        event EventHandler<ProgressChangedEventArgs> RefreshFeatureListBegin;
        event EventHandler<FeatureEventArgs> RefreshFeatureListProgressChanged;
        event EventHandler<RefreshFeatureListCompletedEventArgs> RefreshFeatureListCompleted;
        event EventHandler<ProgressChangedEventArgs> RefreshBorrowListCompleted;

        HostIDList GetHostIDs();

        ServerStatus GetServerStatus();
        bool ServerStartAsync();
        bool ServerStopAsync();
        bool ServerRefreshAsync();

        ManualActivationInfo CreateManualActivationInfo();
        string WriteActivationFile(ManualActivationInfo info);
    }
}
