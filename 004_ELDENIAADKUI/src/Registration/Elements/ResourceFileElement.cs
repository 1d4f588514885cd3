using File = System.IO.File;
using ELDENIA.ADK.UI;

namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// Represents an resource file element.
	/// </summary>
	public class ResourceFileElement: ResourcesElement
	{
		#region Constants

		/// <summary>Resource file node name</summary>
		private const string NODE_NAME = "resourceFile";

		#endregion Constants

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="ResourceFileElement"/> class.
		/// </summary>
		/// <param name="oRegistry">The o registry.</param>
		/// <param name="sPackageID">The so package ID.</param>
		/// <param name="sID">The so ID.</param>
		/// <param name="sPath">The so path.</param>
		/// <param name="sType">Type of the so.</param>
		/// <param name="sAssembly">The so assembly.</param>
		/// <param name="sRevision">The so revision.</param>
		public ResourceFileElement(Registry oRegistry, string sPackageID, System.String sID, System.String sPath, System.String sType, System.String sAssembly, System.String sRevision):
			base(oRegistry, sPackageID)
		{
			m_NodeName = NODE_NAME;

			// Entries are keyed by id. On an update, path and type are rewritten.
			if (RestoreNode("resourceFile[@id='" + sID + "']", sRevision))
			{
				m_Node.Attributes.AddAttribute("id", sID);
				m_Node.Attributes.AddAttribute("path", sPath);
				m_Node.Attributes.AddAttribute("type", sType);

				// The assembly attribute is written only when one is supplied.
				if (sAssembly != null)
				{
					m_Node.Attributes.AddAttribute("assembly", sAssembly);
				}
			}
		}

		#endregion Constructors
	}

    /// <summary>
    /// Represents one manager driver entry, keyed by driver index.
    /// </summary>
    public class ManagerDriverElement : ManagerDriversElement
    {
        #region Constants

        /// <summary>Driver node name</summary>
        private const string NODE_NAME = "managerDriver";

        #endregion Constants

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ManagerDriverElement"/> class.
        /// </summary>
        /// <param name="oRegistry">The o registry.</param>
        /// <param name="sPackageID">The so package ID.</param>
        /// <param name="sDriverIndex">The driver Index.</param>
        /// <param name="sClass">The so class.</param>
        /// <param name="sAssembly">The so assembly.</param>
        /// <param name="sRevision">The so revision.</param>
        public ManagerDriverElement(Registry oRegistry, string sPackageID, string sDriverIndex, string sClass, string sAssembly, string sRevision)
            : base(oRegistry, sPackageID)
        {
            m_NodeName = NODE_NAME;

            // driverIndex is a string key. "1" and "01" are different entries.
            if (RestoreNode("managerDriver[@driverIndex='" + sDriverIndex + "']", sRevision))
            {
                m_Node.Attributes.AddAttribute("driverIndex", sDriverIndex);
                m_Node.Attributes.AddAttribute("class", sClass);
                m_Node.Attributes.AddAttribute("assembly", sAssembly);
            }
        }

        #endregion Constructors
    }

}
