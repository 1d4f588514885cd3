using System;

namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// Marks a service provider or tool window as a development tool: it is registered with the
	/// debug flag and loaded only with the /debug switch.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class, Inherited = true)]
	public class DebugAttribute : Attribute
	{
	}
}
