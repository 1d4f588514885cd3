using System;
using System.Collections.Generic;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// The services waiting to be started. They start in dependency order: a queued service starts
	/// after the queued services it depends on.
	/// </summary>
	public class StartQueue
	{
		private ServiceWrapperDictionary m_servicewrappers;
		private List<IServiceWrapper> m_queue = new List<IServiceWrapper>();

		public StartQueue(ServiceWrapperDictionary servicewrappers)
		{
			m_servicewrappers = servicewrappers;
		}

		public void AddToQueue(IServiceWrapper wrapper)
		{
			if (!m_queue.Contains(wrapper))
				m_queue.Add(wrapper);
		}

		/// <summary>
		/// Starts and empties the queue. A dependency cycle among queued services throws.
		/// </summary>
		public void StartServices()
		{
			List<IServiceWrapper> pending = new List<IServiceWrapper>(m_queue);
			m_queue.Clear();
			List<IServiceWrapper> visiting = new List<IServiceWrapper>();
			foreach (IServiceWrapper wrapper in pending)
				Start(wrapper, pending, visiting);
		}

		private void Start(IServiceWrapper wrapper, List<IServiceWrapper> pending, List<IServiceWrapper> visiting)
		{
			if (wrapper.IsStarted)
				return;
			if (visiting.Contains(wrapper))
				throw new ApplicationException("Service '" + wrapper.ID + "' depends on itself through its dependencies.");

			visiting.Add(wrapper);
			foreach (string id in wrapper.Dependencies)
				if (m_servicewrappers.Contains(id))
					Start(m_servicewrappers[id], pending, visiting);
			visiting.Remove(wrapper);

			wrapper.StartService();
		}
	}
}
