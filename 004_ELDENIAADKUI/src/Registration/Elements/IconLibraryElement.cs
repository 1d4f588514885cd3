namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// IconLibraryElement is the registry wrapper element for the iconLibrary element.
	/// </summary>
	public class IconLibraryElement : ResourcesElement
    {
		private const string NODE_NAME = "iconLibrary";
        
		/// <summary>
		/// There is one icon library node per assembly. The assembly attribute is set only when
		/// RestoreNode allows it for this revision.
		/// </summary>
		public IconLibraryElement( Registry oRegistry, string sPackageID, string sAssembly, string sRevision )
			: base( oRegistry, sPackageID )
        {
			m_NodeName = NODE_NAME;
			if ( RestoreNode( NODE_NAME+"[@assembly='" + sAssembly + "']", sRevision ) )
			{
				m_Node.Attributes.AddAttribute( "assembly", sAssembly );
			}
		}
    }
}
