namespace TorvaZa.SolviTo.FTACore.com.fenlevio.software.licensingws {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    public delegate void RhstRehostCompletedEventHandler(object sender, RhstRehostCompletedEventArgs e);
}
