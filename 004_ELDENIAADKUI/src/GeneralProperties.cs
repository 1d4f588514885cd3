using System;


namespace ELDENIA.ADK.UI
{
	#region General Properties

	/// <summary>
	/// Contains common constants
	/// </summary>
	public class GeneralProperties : MarshalByRefObject
	{
		private event EventHandler _ApplicationReadyChanged;
		/// <summary>
		/// The single instance is created when the type is first used, and every caller of Instance
		/// shares it.
		/// </summary>
		private static GeneralProperties m_instance = new GeneralProperties();
		//Other application variables
		private bool m_ApplicationReady = true;


		/// <summary>
		/// Returning null gives this remoted object an unlimited lease, so a cross-domain proxy to
		/// it is never collected while the application runs.
		/// </summary>
		public override object InitializeLifetimeService()
		{
			return null;
		}

		/// <summary>
		/// Return instance of this class
		/// </summary>
		public static GeneralProperties Instance
		{
			get { return m_instance; }
		}

		//Other application properties goes from here
		/// <summary>
		/// Provides the product name of this software
		/// </summary>
		public string ProductName
		{
			get { return "Arena Visual Designer"; }
		}
		/// <summary>
		/// Returns if the application is ready in current mode
		/// </summary>
		public bool ApplicationReady
		{
			get { return m_ApplicationReady; }
			set
			{
				// The event fires only on a real change; setting the current value again raises
				// nothing.
				if (value != m_ApplicationReady)
				{
					m_ApplicationReady = value;
					OnApplicationReadyChanged();
				}
			}
		}

		public event EventHandler ApplicationReadyChanged
		{
			add { _ApplicationReadyChanged += value;}
			remove { _ApplicationReadyChanged -= value; }
		}

		protected virtual void OnApplicationReadyChanged()
		{
			// Handlers are invoked synchronously on the thread that set ApplicationReady.
			if(_ApplicationReadyChanged != null )
				_ApplicationReadyChanged(this, EventArgs.Empty);
		}
	}
	#endregion
}
