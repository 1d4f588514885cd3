namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// The commands node under the registry root; ApplicationCommands reads its command children.
	/// </summary>
	public class CommandsElement : RegistryElement
	{
		private const string NODE_NAME = "commands";

		public CommandsElement(Registry oRegistry) : base(oRegistry)
		{
			m_NodeName = NODE_NAME;
			RestoreNode();
		}
	}
}
