namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// DataClassesElement represents xml element 'dataClasses'
	/// </summary>
	public class DataClassesElement : PackageElement
	{
		private const string NODE_NAME			= "dataClasses";

		/// <summary>
		/// Standard ctor that ensures 'dataClasses' element existence and reads input data.
		/// </summary>
		public DataClassesElement(Registry oRegistry, string sPackageID) : base(oRegistry, sPackageID)
		{
			// Setting the node name before RestoreNode lets the base class look up the
			// "dataClasses" element.
			m_NodeName = NODE_NAME;

			RestoreNode();
		}
	}
}
