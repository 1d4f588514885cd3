/*
 * Declares navigation services that build a NavigationInfo for a target object and navigate to it,
 * each with an ID, priority and parent service, plus enums for attribute kinds, priorities and
 * failure rules.
 */
using System;


namespace ELDENIA.ADK.UI.Navigation
{
	public interface INavigationService
	{
		string ID { get; }
		INavigationService ParentService { get; }
		NavigationServicePriority Priority { get; }
		bool NavigateObject(NavigationInfo navigationInfo);
		NavigationInfo CreateNavigationInfo(object targetObject);
	}

	public enum NavigationAttributeType
	{
		DataID ,
		ControlID ,
		Index ,
		Tag ,
		ID = DataID,  // the 3D package names the data ID "ID"
		Key ,
		SCHandle
	}

	public enum NavigationServicePriority
	{
		/// <summary>
		/// Priority values rise from Lowest at 0 to Highest at 4.
		/// </summary>
		Lowest = 0,
		Low = 1,
		Normal = 2,
		High = 3,
		Highest = 4
	}

	public enum NavigationFailureRule
	{
		AbortNavigation,
		NavigateParent,
		Error,
		Abort,
		Cancel,
		Stop,
		ShowErrorMessage,
		TargetObjectNotFound,
		AnyPossibleObject
	}
}
