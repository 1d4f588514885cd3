namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// ServiceProvidersElement represents xml element 'ServiceProvidersElement'
	/// </summary>
	public class ServiceProvidersElement : PackageElement
	{
		private const string NODE_NAME			= "serviceProviders";

		/// <summary>
		/// Standard ctor that ensures 'ServiceProvidersElement' element existence and reads input data.
		/// </summary>
		public ServiceProvidersElement(Registry oRegistry, string sPackageID) : base(oRegistry, sPackageID)
		{
			// The node name must be set before RestoreNode runs, because the base class uses it
			// there.
			m_NodeName = NODE_NAME;

			RestoreNode();
		}
	}	// class ServiceProvidersElement
}
