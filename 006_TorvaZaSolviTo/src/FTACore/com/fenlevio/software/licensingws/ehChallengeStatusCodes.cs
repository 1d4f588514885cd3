namespace TorvaZa.SolviTo.FTACore.com.fenlevio.software.licensingws {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3074")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://licensingws.software.vendor.example/v01/")]
    public enum ehChallengeStatusCodes {
        
        /// <remarks/>
        Success,
        
        /// <remarks/>
        SystemException,
        
        /// <remarks/>
        NoWebServiceResponse,
        
        /// <remarks/>
        BackEndDatabaseUnavailable,
        
        /// <remarks/>
        CommsVersionInvalidFormat,
        
        /// <remarks/>
        CommsVersionUpdateRecommended,
        
        /// <remarks/>
        CommsVersionUpdateRequired,
        
        /// <remarks/>
        PasswordInvalid,
        
        /// <remarks/>
        TimeStampInvalid,
        
        /// <remarks/>
        InvalidClientRndData,
    }
}
