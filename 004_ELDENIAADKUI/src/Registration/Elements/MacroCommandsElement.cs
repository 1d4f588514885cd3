using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Registration.Elements
{
    /// <summary>
    /// The &lt;macroCommands&gt; node is a special type of command tag used to connect to the macro 
    /// execution services in the application. 
    /// 
    /// This node does not have any parent-child relationships. It creates special links to the selected 
    /// set of commands, e.g. for use in macros, which are unknown during the design time.
    /// 
    /// Once this node is registered, all commands for this package will go through the macro command 
    /// services in the application during the command execution time.
    /// 
    /// Example:
    /// <code>
    ///     &lt;macroCommands/&gt;
    /// </code>
    /// </summary>
    public class MacroCommandsElement : PackageElement
    {

        /// <summary>
        /// Constructs the <code>MacroCommandsElement</code> object.
        /// </summary>
        /// <param name="oRegistry">Instance of the <code>Registry</code> singleton.</param>
        /// <param name="sPackageID">PackageID to which this node belongs to.</param>
        public MacroCommandsElement(Registry oRegistry, string sPackageID):
            base(oRegistry, sPackageID)
        {
            // The node has no attributes and no key, so at most one macroCommands entry is
            // expected per package.
            m_NodeName = "macroCommands";

            // Try get node in the file
            RestoreNode();
        }
    }
}
