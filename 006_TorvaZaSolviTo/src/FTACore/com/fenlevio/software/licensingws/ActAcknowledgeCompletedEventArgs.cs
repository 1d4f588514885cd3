namespace TorvaZa.SolviTo.FTACore.com.fenlevio.software.licensingws {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class ActAcknowledgeCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal ActAcknowledgeCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public ehActAcknowledgeStatusCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ehActAcknowledgeStatusCodes)(this.results[0]));
            }
        }
    }
}
