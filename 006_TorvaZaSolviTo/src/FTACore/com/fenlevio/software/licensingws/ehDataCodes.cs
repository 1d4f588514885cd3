namespace TorvaZa.SolviTo.FTACore.com.fenlevio.software.licensingws {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3074")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://licensingws.software.vendor.example/v01/")]
    public enum ehDataCodes {
        
        /// <remarks/>
        Success,
        
        /// <remarks/>
        SystemException,
        
        /// <remarks/>
        SerialNumberInvalid,
        
        /// <remarks/>
        SerialNumberLengthTooShort,
        
        /// <remarks/>
        SerialNumberLengthTooLong,
        
        /// <remarks/>
        SerialNumberNotFoundInDB,
        
        /// <remarks/>
        SerialNumRetired,
        
        /// <remarks/>
        SerialNumReverted,
        
        /// <remarks/>
        ProductKeyInvalidCharacter,
        
        /// <remarks/>
        ProductKeyInvalidCheckDigit,
        
        /// <remarks/>
        ProductKeyLengthTooShort,
        
        /// <remarks/>
        ProductKeyLengthTooLong,
        
        /// <remarks/>
        SerialNumAndOrProdKeyNotInDB,
        
        /// <remarks/>
        SerialNumProdKeyCombinationNotFoundInDB,
        
        /// <remarks/>
        SerialNumHostIdCombinationNotFoundInDB,
        
        /// <remarks/>
        HostIdInvalid,
        
        /// <remarks/>
        HostIdLengthTooShort,
        
        /// <remarks/>
        HostIdLengthTooLong,
        
        /// <remarks/>
        RequestInstallsLessThanOne,
        
        /// <remarks/>
        RequestNodeLockedInstallsGreaterThanOne,
        
        /// <remarks/>
        InsufficientInstallsLeftForLicenseConfig,
        
        /// <remarks/>
        InsufficientInstallsLeftForUseOnNewHost,
        
        /// <remarks/>
        InsufficientUpgradeInstallsAvailable,
        
        /// <remarks/>
        InvalidLicenseConfigInfo,
        
        /// <remarks/>
        NodeLockedLicenseAlreadyOnHost,
        
        /// <remarks/>
        NodeLockedLicenseAlreadyRequested,
        
        /// <remarks/>
        FeaturesAreExpired,
        
        /// <remarks/>
        LicenseBuildingError,
        
        /// <remarks/>
        NoAddedRecordsToProcess,
        
        /// <remarks/>
        InvalidRehostCode,
        
        /// <remarks/>
        ExceedsSelfServiceRehostCount,
        
        /// <remarks/>
        NoRehostForDemoSerialNum,
    }
}
