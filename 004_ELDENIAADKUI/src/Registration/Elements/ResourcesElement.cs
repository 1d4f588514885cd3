/*
 * Restores the package's resources node. Derived elements run this constructor before setting
 * their own node name and restoring their own node.
 */
namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// General-purpose resource collection registry element.
	/// </summary>
	public class ResourcesElement : PackageElement
	{
		private const string NODE_NAME = "resources";

		public ResourcesElement( Registry oRegistry, string sPackageID )
			: base( oRegistry, sPackageID )
		{
			m_NodeName = NODE_NAME;					
			RestoreNode();
		}
	}
}
