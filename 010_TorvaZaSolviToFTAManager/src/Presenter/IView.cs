using System.Collections.Generic;
using TorvaZa.SolviTo.FTACore;
using TorvaZa.SolviTo.FTAManager.View;

namespace TorvaZa.SolviTo.FTAManager.Presenter
{
    /// <summary>
    /// The main window as the Presenter sees it: page host, the two feature lists, the progress
    /// form of long operations and help.
    /// </summary>
    internal interface IView
    {
        IListFacade<FeatureInfo> ListBorrow { get; }
        IListFacade<FeatureInfo> ListFindActivations { get; }

        void NavigateToPage(PageID pageID);

        // Progress form: created on the UI thread, shown modal there, driven by the background task.
        void ProgressFormCreate(string title);
        void ProgressFormIndeterminateCreate(string title, string status);
        void ProgressFormShowModal();
        void ProgressFormWaitForLoad();
        void ProgressFormReportProgress(string text, int progress);
        void ProgressFormAddResult(string text);
        void ProgressFormClose();
        bool ProgressFormUserCanceled { get; }

        void SetBorrowedFeatures(List<FeatureInfo> features);
        void SetRefreshFeaturesEnabled(bool enabled);

        void ShowHelp(string helpFile, int topic);
    }
}
