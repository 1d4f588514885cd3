using System;

namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// Base of the application states. A state is identified by its class name; the state service
	/// keeps the last value set for each name and hands it to the subscribers of that name.
	/// </summary>
	public abstract class StateBase
	{
		private object m_ignoredSender;

		/// <summary>
		/// Name of the state: the short name of its class.
		/// </summary>
		public virtual string Name
		{
			get { return GetType().Name; }
		}

		/// <summary>
		/// The value of the state (null unless the state class gives it).
		/// </summary>
		public virtual object ObjectValue
		{
			get { return null; }
		}

		/// <summary>
		/// The subscriber that is not notified of this state (the one that set it).
		/// </summary>
		public void IgnoreSender(object sender)
		{
			m_ignoredSender = sender;
		}

		/// <summary>
		/// True when handler's target is the sender to be ignored.
		/// </summary>
		public bool IsIgnored(Delegate handler)
		{
			return m_ignoredSender != null && handler.Target == m_ignoredSender;
		}

		public override string ToString()
		{
			return Name + "=" + (ObjectValue == null ? "null" : ObjectValue.ToString());
		}
	}
}
