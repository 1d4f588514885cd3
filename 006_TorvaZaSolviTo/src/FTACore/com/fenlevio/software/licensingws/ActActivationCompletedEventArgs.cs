namespace TorvaZa.SolviTo.FTACore.com.fenlevio.software.licensingws {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class ActActivationCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal ActActivationCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public strActActivationResponse Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((strActActivationResponse)(this.results[0]));
            }
        }
        
        public strActivationRecord[] aActivationRecord {
            get {
                this.RaiseExceptionIfNecessary();
                return ((strActivationRecord[])(this.results[1]));
            }
        }
    }
}
