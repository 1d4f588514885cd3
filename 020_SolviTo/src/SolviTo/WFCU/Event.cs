using System;

namespace SolviTo.WFCU
{
	/// <summary>
	/// Summary description for Event.
	/// </summary>
	public class Event
	{
		private string m_sResourceID;
		private string m_sEventMsg;
		private DateTime m_DateTime;
		private WFCUEventType m_WFCUEventType;

		/// <summary>
		/// A null or empty ID gets the unknown-error text as its message, but the stored resource
		/// ID is then set back to the value passed in.
		/// </summary>
		public Event(string sMsgOrID, WFCUEventType eventType, params object[] args)
		{
			//check to see if the strings is empty
			string sMsg = WFCUHelpers.GetStringFromResourceID("ERR_UNKNOWN",
				"ErrorStrings");
			if (null == sMsgOrID || "" == sMsgOrID)
			{
				//Construct message as Resource ID
				m_sResourceID = "ERR_UNKNOWN";
			}
			else
			{
				//retrieve the actual message from the resource file
				sMsg = WFCUHelpers.GetStringFromResourceID(sMsgOrID, "ErrorStrings", args);
			}

			//the message that was passed in
			m_sResourceID = sMsgOrID;

			//message to display
			m_sEventMsg = sMsg;

			//date and time
			m_DateTime = DateTime.Now;

			//type of the event, e.g., error, information, warning
			m_WFCUEventType = eventType;
		}

		//define properties to access specific members

		public string sResourceID
		{
			get 
			{
				return m_sResourceID;
			}
		}
		public string sEventMsg
		{
			get 
			{
				return m_sEventMsg;
			}
		}
		public System.DateTime DateTime
		{
			get 
			{
				return m_DateTime;
			}
		}
		public WFCUEventType WFCUEventType
		{
			get 
			{
				return m_WFCUEventType;
			}
		}

		
	}
}
