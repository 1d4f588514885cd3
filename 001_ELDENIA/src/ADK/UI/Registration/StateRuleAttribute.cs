/*
 * Marks a class as a rule of a given state with a given priority. Verification accepts the class
 * only when it inherits the rule base class, which is named by its full name. Otherwise it logs an
 * error against the class's assembly and returns false. Registration records the state ID, the
 * priority as text, the assembly's application-relative path, the type's full name and the
 * revision in a new StateRuleElement.
 */
using System;
using System.Reflection;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// Registers a class that inherits StateRuleBase as a rule of a state, applied with the given
	/// priority (0 is the highest) before the state is published.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class)]
	public class StateRuleAttribute : Attribute, IRegisterable
	{
		private const string BASE_CLASS = "ELDENIA.ADK.UI.States.StateRuleBase";

		private string m_StateID;
		private int m_Priority;

		public StateRuleAttribute(string stateID, int priority)
		{
			m_StateID = stateID;
			m_Priority = priority;
		}

		bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			// The attribute can only target classes, so the provider here is always a Type.
			Type type = (Type)customAttributeProvider;
			if (ReflectionHelper.InheritsClass(type, BASE_CLASS))
				return true;
			RegistrationHelper.LogErrorMessage(applicationPackageID, type.Assembly.Location, "Registration of " + type.FullName + " class failed because it doesn't inherit from " + BASE_CLASS + " base class.");
			return false;
		}

		void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			Type type = (Type)customAttributeProvider;
			// The priority goes in as its decimal text, for example 2 as "2".
			new StateRuleElement(registry, applicationPackageID, m_StateID, m_Priority.ToString(),
				RegistrationHelper.GetRelativeApplicationPath(type.Assembly.Location), type.FullName, revision);
		}

		void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}
	}
}
