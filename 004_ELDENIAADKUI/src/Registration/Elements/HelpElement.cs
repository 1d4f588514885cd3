namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// The help node under the registry root: the help file and the release notes.
	/// </summary>
	public class HelpElement : RegistryElement
	{
		private const string NODE_NAME = "help";

		public HelpElement(Registry oRegistry, string sHelpFilePath, string sReleaseNotesPath) : base(oRegistry)
		{
			m_NodeName = NODE_NAME;
			RestoreNode();
			if (sHelpFilePath != null)
				m_Node.Attributes.AddAttribute("helpFile", sHelpFilePath);
			if (sReleaseNotesPath != null)
				m_Node.Attributes.AddAttribute("releaseNotes", sReleaseNotesPath);
		}
	}
}
