namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// The managerDrivers node of a package; ExecutionDriver reads its managerDriver children.
	/// </summary>
	public class ManagerDriversElement : PackageElement
	{
		private const string NODE_NAME = "managerDrivers";

		public ManagerDriversElement(Registry oRegistry, string sPackageID) : base(oRegistry, sPackageID)
		{
			m_NodeName = NODE_NAME;
			RestoreNode();
		}
	}
}
