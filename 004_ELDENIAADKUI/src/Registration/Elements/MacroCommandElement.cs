/*
 * Registry element for one macro command, found by its id under a node named macroCommand.
 */
namespace ELDENIA.ADK.UI.Registration.Elements
{
	public class MacroCommandElement : MacroCommandsElement
	{
		public MacroCommandElement( Registry oRegistry, string sID, string sAssembly, string sClass, string sPackageID, string sRevision) : 
			base( oRegistry, sPackageID)
		{
			m_NodeName = "macroCommand";
			// The id, assembly and class attributes are added only when RestoreNode returns true
			// for this id and revision.
			if ( RestoreNode( m_NodeName + "[@id='" + sID + "']", sRevision) )
			{
				m_Node.Attributes.AddAttribute("id", sID);
				m_Node.Attributes.AddAttribute( "assembly", sAssembly);
				m_Node.Attributes.AddAttribute( "class", sClass);
			}
		}
	}
}
