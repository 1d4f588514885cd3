/*
 * Records a local settings template for an assembly under the package's resources, keyed by the
 * assembly path. The assembly and name attributes are written only when RestoreNode, given the
 * revision, returns true.
 */
namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// LocalSettingsTemplateElement is the registry wrapper element for the localSettingsTemplate element.
	/// </summary>
	public class LocalSettingsTemplateElement : ResourcesElement
	{
		private const string NODE_NAME = "localSettingsTemplate";
		
		public LocalSettingsTemplateElement( Registry oRegistry, string sPackageID, string sAssembly, string sTemplate, string sRevision )
			: base( oRegistry, sPackageID )
		{
			m_NodeName = NODE_NAME;
			if ( RestoreNode( NODE_NAME+"[@assembly='" + sAssembly + "']", sRevision ) )
			{
				m_Node.Attributes.AddAttribute( "assembly", sAssembly );
				m_Node.Attributes.AddAttribute( "name", sTemplate );
			}
		}
	}
}
