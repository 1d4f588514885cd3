namespace TorvaZa.SolviTo.FTACore.com.fenlevio.software.licensingws {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3074")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://licensingws.software.vendor.example/v01/")]
    public enum ehClientStatusCodes {
        
        /// <remarks/>
        Success,
        
        /// <remarks/>
        Failure,
    }
}
