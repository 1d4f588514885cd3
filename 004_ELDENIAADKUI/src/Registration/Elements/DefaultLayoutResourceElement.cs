namespace ELDENIA.ADK.UI.Registration.Elements {
	/// <summary>
	/// Contains registry functions for the resource element.
	/// </summary>
	public class DefaultLayoutResourceElement : ResourcesElement {
        /// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="oRegistry">The registry to work with.</param>
		/// <param name="sPackageID">Package ID</param>
        /// <param name="sAssembly">Defines the assembly</param>
        /// <param name="sResourceID">Defines the resource</param>
        /// <param name="sRevision">Defines the revision</param>
        public DefaultLayoutResourceElement(Registry   oRegistry,
                               string sPackageID,
                               string sAssembly,
                               string sResourceID,
                               string sRevision)
			: base(oRegistry, sPackageID) {
			m_NodeName      = NODE_NAME;

			// Only one defaultLayout node exists per package; it is matched by name alone.
			if (RestoreNode(NODE_NAME, sRevision)) {
                m_Node.Attributes.AddAttribute("assembly", sAssembly);
                m_Node.Attributes.AddAttribute("resourceID", sResourceID);
			}
		}

        #region Constants
        private const string NODE_NAME = "defaultLayout";
		#endregion

	}
}
