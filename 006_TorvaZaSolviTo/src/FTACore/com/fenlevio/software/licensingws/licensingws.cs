namespace TorvaZa.SolviTo.FTACore.com.fenlevio.software.licensingws {
    using System;
    using System.Web.Services;
    using System.Diagnostics;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.ComponentModel;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="LicensingWebServiceSoap", Namespace="http://licensingws.software.vendor.example/v01/")]
    public class LicensingWebService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        private clsRequestHeader clsRequestHeaderValueField;
        
        private System.Threading.SendOrPostCallback ChallengeOperationCompleted;
        
        private System.Threading.SendOrPostCallback ActQueryOperationCompleted;
        
        private System.Threading.SendOrPostCallback ActActivationOperationCompleted;
        
        private System.Threading.SendOrPostCallback ActAcknowledgeOperationCompleted;
        
        private System.Threading.SendOrPostCallback RhstRehostOperationCompleted;
        
        private bool useDefaultCredentialsSetExplicitly;

        public event ChallengeCompletedEventHandler ChallengeCompleted;
        
        public event ActQueryCompletedEventHandler ActQueryCompleted;
        
        public event ActActivationCompletedEventHandler ActActivationCompleted;
        
        public event ActAcknowledgeCompletedEventHandler ActAcknowledgeCompleted;
        
        public event RhstRehostCompletedEventHandler RhstRehostCompleted;

        
        protected override System.Net.WebRequest  GetWebRequest (System.Uri uri)
        {
            System.Net.HttpWebRequest webRequest;
            webRequest = (System.Net.HttpWebRequest) base.GetWebRequest(uri);
            webRequest.KeepAlive = false;
            webRequest.ProtocolVersion = System.Net.HttpVersion.Version10;
            return webRequest;
        }


        public LicensingWebService() {
            this.Url = "https://licensingws.software.vendor.example/v01/LicensingWebService.asmx";
            if ((this.IsLocalFileSystemWebService(this.Url) == true)) {
                this.UseDefaultCredentials = true;
                this.useDefaultCredentialsSetExplicitly = false;
            }
            else {
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }

        public clsRequestHeader clsRequestHeaderValue {
            get {
                return this.clsRequestHeaderValueField;
            }
            set {
                this.clsRequestHeaderValueField = value;
            }
        }

        public new string Url {
            get {
                return base.Url;
            }
            set {
                if ((((this.IsLocalFileSystemWebService(base.Url) == true) 
                            && (this.useDefaultCredentialsSetExplicitly == false)) 
                            && (this.IsLocalFileSystemWebService(value) == false))) {
                    base.UseDefaultCredentials = false;
                }
                base.Url = value;
            }
        }

        public new bool UseDefaultCredentials {
            get {
                return base.UseDefaultCredentials;
            }
            set {
                base.UseDefaultCredentials = value;
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("clsRequestHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://licensingws.software.vendor.example/v01/Challenge", RequestNamespace="http://licensingws.software.vendor.example/v01/", ResponseNamespace="http://licensingws.software.vendor.example/v01/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [SoapExtensions.TraceExtension(FileName = "C:\\FTActivateSoapv2.0.xml")]
        public strChallengeResponse Challenge(string sClientRndData) {
            object[] results = this.Invoke("Challenge", new object[] {
                        sClientRndData});
            return ((strChallengeResponse)(results[0]));
        }
        
        public System.IAsyncResult BeginChallenge(string sClientRndData, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("Challenge", new object[] {
                        sClientRndData}, callback, asyncState);
        }
        
        public strChallengeResponse EndChallenge(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((strChallengeResponse)(results[0]));
        }
        
        public void ChallengeAsync(string sClientRndData) {
            this.ChallengeAsync(sClientRndData, null);
        }
        
        public void ChallengeAsync(string sClientRndData, object userState) {
            if ((this.ChallengeOperationCompleted == null)) {
                this.ChallengeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnChallengeOperationCompleted);
            }
            this.InvokeAsync("Challenge", new object[] {
                        sClientRndData}, this.ChallengeOperationCompleted, userState);
        }
        
        private void OnChallengeOperationCompleted(object arg) {
            if ((this.ChallengeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ChallengeCompleted(this, new ChallengeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("clsRequestHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://licensingws.software.vendor.example/v01/ActQuery", RequestNamespace="http://licensingws.software.vendor.example/v01/", ResponseNamespace="http://licensingws.software.vendor.example/v01/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [SoapExtensions.TraceExtension(FileName = "C:\\FTActivateSoapv2.0.xml")]
        public strActQueryResponse ActQuery(string sSessionGUID, [System.Xml.Serialization.XmlArrayItemAttribute(IsNullable=false)] strSerialNumProdKeyRecord[] aSerialNumProdKeyRecord) {
            object[] results = this.Invoke("ActQuery", new object[] {
                        sSessionGUID,
                        aSerialNumProdKeyRecord});
            return ((strActQueryResponse)(results[0]));
        }
        
        public System.IAsyncResult BeginActQuery(string sSessionGUID, strSerialNumProdKeyRecord[] aSerialNumProdKeyRecord, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("ActQuery", new object[] {
                        sSessionGUID,
                        aSerialNumProdKeyRecord}, callback, asyncState);
        }
        
        public strActQueryResponse EndActQuery(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((strActQueryResponse)(results[0]));
        }
        
        public void ActQueryAsync(string sSessionGUID, strSerialNumProdKeyRecord[] aSerialNumProdKeyRecord) {
            this.ActQueryAsync(sSessionGUID, aSerialNumProdKeyRecord, null);
        }
        
        public void ActQueryAsync(string sSessionGUID, strSerialNumProdKeyRecord[] aSerialNumProdKeyRecord, object userState) {
            if ((this.ActQueryOperationCompleted == null)) {
                this.ActQueryOperationCompleted = new System.Threading.SendOrPostCallback(this.OnActQueryOperationCompleted);
            }
            this.InvokeAsync("ActQuery", new object[] {
                        sSessionGUID,
                        aSerialNumProdKeyRecord}, this.ActQueryOperationCompleted, userState);
        }
        
        private void OnActQueryOperationCompleted(object arg) {
            if ((this.ActQueryCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ActQueryCompleted(this, new ActQueryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("clsRequestHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://licensingws.software.vendor.example/v01/ActActivation", RequestNamespace="http://licensingws.software.vendor.example/v01/", ResponseNamespace="http://licensingws.software.vendor.example/v01/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [SoapExtensions.TraceExtension(FileName = "C:\\FTActivateSoapv2.0.xml")]
        public strActActivationResponse ActActivation(string sSessionGUID, [System.Xml.Serialization.XmlArrayItemAttribute(IsNullable=false)] ref strActivationRecord[] aActivationRecord) {
            object[] results = this.Invoke("ActActivation", new object[] {
                        sSessionGUID,
                        aActivationRecord});
            aActivationRecord = ((strActivationRecord[])(results[1]));
            return ((strActActivationResponse)(results[0]));
        }
        
        public System.IAsyncResult BeginActActivation(string sSessionGUID, strActivationRecord[] aActivationRecord, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("ActActivation", new object[] {
                        sSessionGUID,
                        aActivationRecord}, callback, asyncState);
        }
        
        public strActActivationResponse EndActActivation(System.IAsyncResult asyncResult, out strActivationRecord[] aActivationRecord) {
            object[] results = this.EndInvoke(asyncResult);
            aActivationRecord = ((strActivationRecord[])(results[1]));
            return ((strActActivationResponse)(results[0]));
        }
        
        public void ActActivationAsync(string sSessionGUID, strActivationRecord[] aActivationRecord) {
            this.ActActivationAsync(sSessionGUID, aActivationRecord, null);
        }
        
        public void ActActivationAsync(string sSessionGUID, strActivationRecord[] aActivationRecord, object userState) {
            if ((this.ActActivationOperationCompleted == null)) {
                this.ActActivationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnActActivationOperationCompleted);
            }
            this.InvokeAsync("ActActivation", new object[] {
                        sSessionGUID,
                        aActivationRecord}, this.ActActivationOperationCompleted, userState);
        }
        
        private void OnActActivationOperationCompleted(object arg) {
            if ((this.ActActivationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ActActivationCompleted(this, new ActActivationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("clsRequestHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://licensingws.software.vendor.example/v01/ActAcknowledge", RequestNamespace="http://licensingws.software.vendor.example/v01/", ResponseNamespace="http://licensingws.software.vendor.example/v01/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [SoapExtensions.TraceExtension(FileName = "C:\\FTActivateSoapv2.0.xml")]
        public ehActAcknowledgeStatusCodes ActAcknowledge(string sSessionGUID, string sAckGUID, ehClientStatusCodes hClientStatusCode) {
            object[] results = this.Invoke("ActAcknowledge", new object[] {
                        sSessionGUID,
                        sAckGUID,
                        hClientStatusCode});
            return ((ehActAcknowledgeStatusCodes)(results[0]));
        }
        
        public System.IAsyncResult BeginActAcknowledge(string sSessionGUID, string sAckGUID, ehClientStatusCodes hClientStatusCode, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("ActAcknowledge", new object[] {
                        sSessionGUID,
                        sAckGUID,
                        hClientStatusCode}, callback, asyncState);
        }
        
        public ehActAcknowledgeStatusCodes EndActAcknowledge(System.IAsyncResult asyncResult) {
            object[] results = this.EndInvoke(asyncResult);
            return ((ehActAcknowledgeStatusCodes)(results[0]));
        }
        
        public void ActAcknowledgeAsync(string sSessionGUID, string sAckGUID, ehClientStatusCodes hClientStatusCode) {
            this.ActAcknowledgeAsync(sSessionGUID, sAckGUID, hClientStatusCode, null);
        }
        
        public void ActAcknowledgeAsync(string sSessionGUID, string sAckGUID, ehClientStatusCodes hClientStatusCode, object userState) {
            if ((this.ActAcknowledgeOperationCompleted == null)) {
                this.ActAcknowledgeOperationCompleted = new System.Threading.SendOrPostCallback(this.OnActAcknowledgeOperationCompleted);
            }
            this.InvokeAsync("ActAcknowledge", new object[] {
                        sSessionGUID,
                        sAckGUID,
                        hClientStatusCode}, this.ActAcknowledgeOperationCompleted, userState);
        }
        
        private void OnActAcknowledgeOperationCompleted(object arg) {
            if ((this.ActAcknowledgeCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ActAcknowledgeCompleted(this, new ActAcknowledgeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapHeaderAttribute("clsRequestHeaderValue")]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://licensingws.software.vendor.example/v01/RhstRehost", RequestNamespace="http://licensingws.software.vendor.example/v01/", ResponseNamespace="http://licensingws.software.vendor.example/v01/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [SoapExtensions.TraceExtension(FileName = "C:\\FTActivateSoapv2.0.xml")]
        public strRhstRehostResponse RhstRehost(string sSessionGUID, [System.Xml.Serialization.XmlArrayItemAttribute(IsNullable=false)] ref strRehostRecord[] aRehostRecord) {
            object[] results = this.Invoke("RhstRehost", new object[] {
                        sSessionGUID,
                        aRehostRecord});
            aRehostRecord = ((strRehostRecord[])(results[1]));
            return ((strRhstRehostResponse)(results[0]));
        }
        
        public void RhstRehostAsync(string sSessionGUID, strRehostRecord[] aRehostRecord) {
            this.RhstRehostAsync(sSessionGUID, aRehostRecord, null);
        }
        
        public void RhstRehostAsync(string sSessionGUID, strRehostRecord[] aRehostRecord, object userState) {
            if ((this.RhstRehostOperationCompleted == null)) {
                this.RhstRehostOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRhstRehostOperationCompleted);
            }
            this.InvokeAsync("RhstRehost", new object[] {
                        sSessionGUID,
                        aRehostRecord}, this.RhstRehostOperationCompleted, userState);
        }
        
        private void OnRhstRehostOperationCompleted(object arg) {
            if ((this.RhstRehostCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.RhstRehostCompleted(this, new RhstRehostCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        public new void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
        
        private bool IsLocalFileSystemWebService(string url) {
            if (((url == null) 
                        || (url == string.Empty))) {
                return false;
            }
            System.Uri wsUri = new System.Uri(url);
            if (((wsUri.Port >= 1024) 
                        && (string.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) == 0))) {
                return true;
            }
            return false;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://licensingws.software.vendor.example/v01/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://licensingws.software.vendor.example/v01/", IsNullable=false)]
    public class clsRequestHeader : System.Web.Services.Protocols.SoapHeader {
        
        private string TickCountField;
        
        private string sCommsVersionField;
        
        private string sPasswordField;
        
        private System.DateTime dTimeStampField;
        
        public string sCommsVersion {
            get {
                return this.sCommsVersionField;
            }
            set {
                this.sCommsVersionField = value;
            }
        }
        
        public string TickCount {
            get {
                return this.TickCountField;
            }
            set {
                this.TickCountField = value;
            }
        }
        
        public string sPassword {
            get {
                return this.sPasswordField;
            }
            set {
                this.sPasswordField = value;
            }
        }
        
        public System.DateTime dTimeStamp {
            get {
                return this.dTimeStampField;
            }
            set {
                this.dTimeStampField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3074")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://licensingws.software.vendor.example/v01/")]
    public class strRhstRehostResponse {
        
        private ehActQueryStatusCodes hGeneralStatusCodeField;
        
        private strRehostStatusCode[] aRehostStatusField;
        
        public ehActQueryStatusCodes hGeneralStatusCode {
            get {
                return this.hGeneralStatusCodeField;
            }
            set {
                this.hGeneralStatusCodeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlArrayItemAttribute(IsNullable=false)]
        public strRehostStatusCode[] aRehostStatus {
            get {
                return this.aRehostStatusField;
            }
            set {
                this.aRehostStatusField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3074")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://licensingws.software.vendor.example/v01/")]
    public class strRehostRecord {
        
        private short hRecordIdField;
        
        private string sSerialNumberField;
        
        private string sHostIDField;
        
        private string sRehostCodeField;
        
        public short hRecordId {
            get {
                return this.hRecordIdField;
            }
            set {
                this.hRecordIdField = value;
            }
        }
        
        public string sSerialNumber {
            get {
                return this.sSerialNumberField;
            }
            set {
                this.sSerialNumberField = value;
            }
        }
        
        public string sHostID {
            get {
                return this.sHostIDField;
            }
            set {
                this.sHostIDField = value;
            }
        }
        
        public string sRehostCode {
            get {
                return this.sRehostCodeField;
            }
            set {
                this.sRehostCodeField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3074")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://licensingws.software.vendor.example/v01/")]
    public class strLicenseTextInfo {
        
        private string sHostIdField;
        
        private ehLicLicenseTypes hLicenseTypeField;
        
        private string sLicenseFileNameField;
        
        private string sLicenseTextField;
        
        public string sHostId {
            get {
                return this.sHostIdField;
            }
            set {
                this.sHostIdField = value;
            }
        }
        
        public ehLicLicenseTypes hLicenseType {
            get {
                return this.hLicenseTypeField;
            }
            set {
                this.hLicenseTypeField = value;
            }
        }
        
        public string sLicenseFileName {
            get {
                return this.sLicenseFileNameField;
            }
            set {
                this.sLicenseFileNameField = value;
            }
        }
        
        public string sLicenseText {
            get {
                return this.sLicenseTextField;
            }
            set {
                this.sLicenseTextField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3074")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://licensingws.software.vendor.example/v01/")]
    public class strLicenseStatusInfo {
        
        private short hRecordIdField;
        
        private ehDataCodes hStatusCodeField;
        
        public short hRecordId {
            get {
                return this.hRecordIdField;
            }
            set {
                this.hRecordIdField = value;
            }
        }
        
        public ehDataCodes hStatusCode {
            get {
                return this.hStatusCodeField;
            }
            set {
                this.hStatusCodeField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3074")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://licensingws.software.vendor.example/v01/")]
    public class strActActivationResponse {
        
        private ehActActivationStatusCodes hGeneralStatusCodeField;
        
        private string sAckGUIDField;
        
        private strLicenseStatusInfo[] aLicenseStatusInfoField;
        
        private strLicenseTextInfo[] aLicenseTextInfoField;
        
        public ehActActivationStatusCodes hGeneralStatusCode {
            get {
                return this.hGeneralStatusCodeField;
            }
            set {
                this.hGeneralStatusCodeField = value;
            }
        }
        
        public string sAckGUID {
            get {
                return this.sAckGUIDField;
            }
            set {
                this.sAckGUIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlArrayItemAttribute(IsNullable=false)]
        public strLicenseStatusInfo[] aLicenseStatusInfo {
            get {
                return this.aLicenseStatusInfoField;
            }
            set {
                this.aLicenseStatusInfoField = value;
            }
        }
        
        [System.Xml.Serialization.XmlArrayItemAttribute(IsNullable=false)]
        public strLicenseTextInfo[] aLicenseTextInfo {
            get {
                return this.aLicenseTextInfoField;
            }
            set {
                this.aLicenseTextInfoField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://licensingws.software.vendor.example/v01/")]
    public class strActivationRecord {
        
        private short hRecordIdField;
        
        private string[] sHostIdField;
        
        private string[] sServerNameField;
        
        private string sSerialNumberField;
        
        private string sProductKeyField;
        
        private short hRequestedInstallsField;
        
        public short hRecordId {
            get {
                return this.hRecordIdField;
            }
            set {
                this.hRecordIdField = value;
            }
        }
        
        public string[] sHostId {
            get {
                return this.sHostIdField;
            }
            set {
                this.sHostIdField = value;
            }
        }
        
        public string[] sServerName {
            get {
                return this.sServerNameField;
            }
            set {
                this.sServerNameField = value;
            }
        }
        
        public string sSerialNumber {
            get {
                return this.sSerialNumberField;
            }
            set {
                this.sSerialNumberField = value;
            }
        }
        
        public string sProductKey {
            get {
                return this.sProductKeyField;
            }
            set {
                this.sProductKeyField = value;
            }
        }
        
        public short hRequestedInstalls {
            get {
                return this.hRequestedInstallsField;
            }
            set {
                this.hRequestedInstallsField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://licensingws.software.vendor.example/v01/")]
    public class strSerialNumLicCfgVerDetail {
        
        private short hRecordIdField;
        
        private ehDataCodes hStatusCodeField;
        
        private string sProductDescField;
        
        private string sRevisionField;
        
        private string sLicenseTypeField;
        
        private short hTotalInstallsField;
        
        private short hUsedLicCfgVerInstallsField;
        
        private short hAvailableLicCfgVerInstallsField;
        
        private string sLicConfigLifeTermDescField;
        
        public short hRecordId {
            get {
                return this.hRecordIdField;
            }
            set {
                this.hRecordIdField = value;
            }
        }
        
        public ehDataCodes hStatusCode {
            get {
                return this.hStatusCodeField;
            }
            set {
                this.hStatusCodeField = value;
            }
        }
        
        public string sProductDesc {
            get {
                return this.sProductDescField;
            }
            set {
                this.sProductDescField = value;
            }
        }
        
        public string sRevision {
            get {
                return this.sRevisionField;
            }
            set {
                this.sRevisionField = value;
            }
        }
        
        public string sLicenseType {
            get {
                return this.sLicenseTypeField;
            }
            set {
                this.sLicenseTypeField = value;
            }
        }
        
        public short hTotalInstalls {
            get {
                return this.hTotalInstallsField;
            }
            set {
                this.hTotalInstallsField = value;
            }
        }
        
        public short hUsedLicCfgVerInstalls {
            get {
                return this.hUsedLicCfgVerInstallsField;
            }
            set {
                this.hUsedLicCfgVerInstallsField = value;
            }
        }
        
        public short hAvailableLicCfgVerInstalls {
            get {
                return this.hAvailableLicCfgVerInstallsField;
            }
            set {
                this.hAvailableLicCfgVerInstallsField = value;
            }
        }
        
        public string sLicConfigLifeTermDesc {
            get {
                return this.sLicConfigLifeTermDescField;
            }
            set {
                this.sLicConfigLifeTermDescField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://licensingws.software.vendor.example/v01/")]
    public class strActQueryResponse {
        
        private ehActQueryStatusCodes hGeneralStatusCodeField;
        
        private strSerialNumLicCfgVerDetail[] aSerialNumLicCfgVerDetailField;
        
        public ehActQueryStatusCodes hGeneralStatusCode {
            get {
                return this.hGeneralStatusCodeField;
            }
            set {
                this.hGeneralStatusCodeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlArrayItemAttribute(IsNullable=false)]
        public strSerialNumLicCfgVerDetail[] aSerialNumLicCfgVerDetail {
            get {
                return this.aSerialNumLicCfgVerDetailField;
            }
            set {
                this.aSerialNumLicCfgVerDetailField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://licensingws.software.vendor.example/v01/")]
    public class strSerialNumProdKeyRecord {
        
        private short hRecordIdField;
        
        private string sSerialNumberField;
        
        private string sProductKeyField;
        
        public short hRecordId {
            get {
                return this.hRecordIdField;
            }
            set {
                this.hRecordIdField = value;
            }
        }
        
        public string sSerialNumber {
            get {
                return this.sSerialNumberField;
            }
            set {
                this.sSerialNumberField = value;
            }
        }
        
        public string sProductKey {
            get {
                return this.sProductKeyField;
            }
            set {
                this.sProductKeyField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class ChallengeCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal ChallengeCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public strChallengeResponse Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((strChallengeResponse)(this.results[0]));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3074")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://licensingws.software.vendor.example/v01/")]
    public class strRehostStatusCode {
        
        private short hRecordIdField;
        
        private ehDataCodes hRehostStatusCodeField;
        
        private string sSerialNumberField;
        
        private string sHostIDField;
        
        private short hTotalInstallsField;
        
        public short hRecordId {
            get {
                return this.hRecordIdField;
            }
            set {
                this.hRecordIdField = value;
            }
        }
        
        public ehDataCodes hRehostStatusCode {
            get {
                return this.hRehostStatusCodeField;
            }
            set {
                this.hRehostStatusCodeField = value;
            }
        }
        
        public string sSerialNumber {
            get {
                return this.sSerialNumberField;
            }
            set {
                this.sSerialNumberField = value;
            }
        }
        
        public string sHostID {
            get {
                return this.sHostIDField;
            }
            set {
                this.sHostIDField = value;
            }
        }
        
        public short hTotalInstalls {
            get {
                return this.hTotalInstallsField;
            }
            set {
                this.hTotalInstallsField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://licensingws.software.vendor.example/v01/")]
    public class strChallengeResponse {
        
        private ehChallengeStatusCodes hStatusCodeField;
        
        private string sClientRndDataField;
        
        private string sSessionGUIDField;
        
        public ehChallengeStatusCodes hStatusCode {
            get {
                return this.hStatusCodeField;
            }
            set {
                this.hStatusCodeField = value;
            }
        }
        
        public string sClientRndData {
            get {
                return this.sClientRndDataField;
            }
            set {
                this.sClientRndDataField = value;
            }
        }
        
        public string sSessionGUID {
            get {
                return this.sSessionGUIDField;
            }
            set {
                this.sSessionGUIDField = value;
            }
        }
    }
}
