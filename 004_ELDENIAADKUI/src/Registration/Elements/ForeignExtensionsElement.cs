using System;

namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// Wrapper for the document type element.
	/// </summary>
	public class ForeignExtensionsElement : DocumentManagementElement
	{

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="oRegistry">The registry to work with.</param>
		/// <param name="sPackageID">Package ID</param>
        /// <param name="sAssembly">Document type assembly</param>
        /// <param name="sClassName">Document type class</param>
		public ForeignExtensionsElement(Registry	oRegistry,
			String		sPackageID,
			String		sAssembly,
			String		sClassName,
            String      sRevision)

			: base(oRegistry, sPackageID, sAssembly, sClassName, sRevision)
		{
			m_NodeName = NODE_NAME;
			// The foreignExtensions node is found or made under the document type node of the base
			// class.
			RestoreNode();
		}

		#region Constants
		private const string NODE_NAME = "foreignExtensions";
		#endregion
	}
}
