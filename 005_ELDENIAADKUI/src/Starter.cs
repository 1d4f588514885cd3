/*
 * Program entry point; all startup work is delegated to Executor.StartApplication.
 */
using System;

namespace ELDENIA.ADK.UI
{
	public class Starter
	{
		/// <summary>
		/// Runs the main thread as a single-threaded COM apartment.
		/// </summary>
		[STAThread]
		static void Main() 
		{
            Executor.StartApplication();			
		}
	}
}
