/*
 * Records a recent-files processor under the package's document management element. It finds the
 * node by the pair of class and assembly, then writes both as attributes.
 */
namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// Recent files processor registry element.
	/// </summary>
	  public class RecentFilesProcessorElement : DocumentManagementsElement
    {
		public RecentFilesProcessorElement( Registry oRegistry, string sAssembly, string sClass, string sPackageID )
			:  base( oRegistry, sPackageID )
        {
			m_NodeName = "recentFilesProcessor";
			
			RestoreNode( m_NodeName+"[@class='" + sClass + "' and @assembly='" + sAssembly + "']" );
			m_Node.Attributes.AddAttribute( "assembly", sAssembly );
			m_Node.Attributes.AddAttribute( "class", sClass );
		}
	}
}
