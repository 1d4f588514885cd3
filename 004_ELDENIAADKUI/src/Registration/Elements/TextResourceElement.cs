namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// Contains registry functions for the resource element.
	/// </summary>
	public class TextResourceElement : ResourcesElement
	{
        /// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="oRegistry">The registry to work with.</param>
		/// <param name="sPackageID">Package ID</param>
        /// <param name="sAssembly">Defines the type</param>
        /// <param name="sTable">Defines the table</param>
        /// <param name="sRevision">Defines the revision</param>
		public TextResourceElement(Registry		oRegistry,
                                   string       sPackageID,
                                   string       sAssembly,
                                   string       sTable,
                                   string       sRevision)
			: base(oRegistry, sPackageID)
        {
			m_NodeName      = TextResourceElement.NODE_NAME;

			// Attributes are written only when RestoreNode reports true; the assembly name is the
			// key within textResource nodes.
			if (RestoreNode("textResource[@assembly='" + sAssembly + "']", sRevision)) 
            {
                m_Node.Attributes.AddAttribute("assembly", sAssembly);
                m_Node.Attributes.AddAttribute("table",    sTable);
			}
		}

        #region Constants
        private const string NODE_NAME = "textResource";
		#endregion

	}
}
