using System;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// The running services by type. A service that is not running yet is started when it is asked
	/// for.
	/// </summary>
	public class ServicesCollection
	{
		private ServiceWrapperDictionary m_servicewrappers;

		public ServicesCollection(ServiceWrapperDictionary servicewrappers)
		{
			m_servicewrappers = servicewrappers;
		}

		public IDisposable this[Type service]
		{
			get
			{
				IServiceWrapper wrapper = m_servicewrappers[service];
				if (!wrapper.IsStarted)
					wrapper.StartService();
				return wrapper.Service;
			}
		}
	}
}
