namespace TorvaZa.SolviTo.FTAManager.Presenter
{
    /// <summary>
    /// Every page of the manager, for navigation, help context and page trees.
    /// </summary>
    public enum PageID
    {
        Home,
        GetNewActivations,
        GetNewActivationStep1,
        GetNewActivationStep2,
        GetNewActivationStep3,
        GetNewActivationStep4,
        GetNewActivationChooseDestination,
        GetNewActivationChooseInternetNearPhase,
        GetNewActivationCopyFilesConfirmation,
        GetNewActivationGetDownloadedFilesLocation,
        GetNewActivationStepCreateHostIDFile,
        GetNewActivationStepGatherInfo,
        GetNewActivationStepGetHostIDFile,
        GetNewActivationStepGetHostIDs,
        GetNewActivationStepManualCreate,
        GetNewActivationStepTechSupport,
        Rehost,
        RehostStart,
        RehostSelectActivations,
        RehostGetTransportFileName,
        RehostEndInternetSuccess,
        RehostEndInternetFail,
        RehostEndNoInternet,
        RehostEndOtherInternet,
        BorrowActivations,
        BorrowSelect,
        BorrowSetTerm,
        BorrowResults,
        ReturnActivations,
        ReturnSelect,
        ReturnResults,
        FindAvailableActivations,
        ManageServer,
        Advanced,
        CommSettings,
        FileAccess
    }
}
