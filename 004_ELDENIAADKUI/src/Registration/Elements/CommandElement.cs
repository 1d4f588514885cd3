/*
 * Finds or creates the command node keyed by its id attribute, then writes the id, assembly and
 * class attributes onto it.
 */
namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// Command registry element.
	/// </summary>
	public class CommandElement : CommandsElement
	{
		public CommandElement( string sID, string sAssembly, string sClass, Registry registry )
			: base( registry )
		{
			m_NodeName = "command";
			RestoreNode( m_NodeName + "[@id='" + sID + "']" );
			m_Node.Attributes.AddAttribute( "id", sID );
			m_Node.Attributes.AddAttribute( "assembly", sAssembly );
			m_Node.Attributes.AddAttribute( "class", sClass );
		}
	}
}
