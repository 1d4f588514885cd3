namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// Wrapper for the dialogs element element.
	/// </summary>
	public class DialogsElement : PackageElement
	{

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="oRegistry">The registry to work with.</param>
		public DialogsElement(Registry	oRegistry, string sPackageID) : base(oRegistry, sPackageID)
		{
			m_NodeName = NODE_NAME;
			// Finds or makes the dialogs node in the package.
			RestoreNode();
		}

		#region Constants
		private const string NODE_NAME = "dialogs";
		#endregion
	}
}
