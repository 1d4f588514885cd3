/*
 * Exception used to end manager execution, carrying an integer result and an optional causing
 * exception. Executor.RunEngine catches it, even when it is nested as an InnerException, and
 * reports no error.
 */
using System;

using ELDENIA.ADK;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Specialized Exception to indicate that the manager execution should stop
	/// </summary>
	public class StopManagerExecutionException : Exception
	{
		#region Instance members
		protected int		m_Result;
		protected Exception	m_resException;
		#endregion

		#region Public Read-only properties
		public int Result
		{
			get { return m_Result;}
		}

		public Exception ResultException
		{
			get {return m_resException;}
		}
		#endregion

		#region Constructors

		public StopManagerExecutionException()
		{
			m_Result = 0; // Return S_OK
			m_resException = null;
		}

		public StopManagerExecutionException(int result)
		{
			m_Result = result;
			m_resException = null;
		}

		public StopManagerExecutionException(int result, Exception resultException)
		{
			m_Result = result;
			m_resException = resultException;
		}

		public StopManagerExecutionException(Exception resultException)
		{
			// Passing only an exception sets the result to -1, while the parameterless constructor
			// uses 0.
			m_Result = -1;
			m_resException = resultException;
		}

		#endregion
	}
}
