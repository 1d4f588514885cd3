namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// Represents toolbar element, which contains toolbar items.
	/// </summary>
	public class ToolbarElement: PackageElement
	{
		#region Constants

		/// <summary>Toolbar node name</summary>
		private const string NODE_NAME = "toolbar";

		#endregion Constants

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="ToolbarElement"/> class.
		/// </summary>
		/// <param name="oRegistry">The o registry.</param>
		/// <param name="sPackageID">The so package ID.</param>
		/// <param name="contextID">The context ID.</param>
		public ToolbarElement(Registry oRegistry, string sPackageID, string contextID): 
			base(oRegistry, sPackageID)
		{
			// The node name has to be set before RestoreNode, which relies on it.
			m_NodeName = NODE_NAME;

			// There is one toolbar node per context ID. contextID goes into the XPath unescaped,
			// so a quote in it breaks the query.
			RestoreNode("toolbar[@contextID='" + contextID + "']");
			m_Node.Attributes.AddAttribute("contextID", contextID);
		}

		#endregion Constructors
	}
}
