namespace TorvaZa.SolviTo.FTACore.com.fenlevio.software.licensingws {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class RhstRehostCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal RhstRehostCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public strRhstRehostResponse Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((strRhstRehostResponse)(this.results[0]));
            }
        }
        
        public strRehostRecord[] aRehostRecord {
            get {
                this.RaiseExceptionIfNecessary();
                return ((strRehostRecord[])(this.results[1]));
            }
        }
    }
}
