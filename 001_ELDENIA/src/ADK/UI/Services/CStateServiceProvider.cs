using System;
using System.Collections.Generic;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.States;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// The state service: keeps the last value of each application state (by the state's class
	/// name), runs the state's registered rules before it is stored and its post rules after its
	/// subscribers have been told, and tells the subscribers of that name of every new value.
	/// </summary>
	[ServiceProvider(ServiceStartup.Auto, new string[] { "CRegistryServiceProvider" })]
	public class CStateServiceProvider : IDisposable
	{
		private static CStateServiceProvider m_instance;

		private Dictionary<string, StateBase> m_states = new Dictionary<string, StateBase>();
		private Dictionary<string, List<StateChangeHandler>> m_subscribers = new Dictionary<string, List<StateChangeHandler>>();
		private Dictionary<string, List<StateRuleBase>> m_rules = new Dictionary<string, List<StateRuleBase>>();
		private Dictionary<string, List<StateRuleBase>> m_postRules = new Dictionary<string, List<StateRuleBase>>();

		public CStateServiceProvider()
		{
			m_instance = this;
		}

		public static CStateServiceProvider Instance
		{
			get { return m_instance; }
		}

		/// <summary>
		/// Sets a new value of a state: its rules run first (a rule may replace the state, end the
		/// rule chain with Handled or refuse it with Cancel), then the value is stored, the
		/// subscribers are called (but the ignored sender) and the post rules run.
		/// </summary>
		public void SetState(StateBase state)
		{
			if (state == null)
				throw new ArgumentNullException("state");
			string name = state.Name;
			if (ApplyRules(GetRules(m_rules, name, "stateRule"), ref state) == RuleResult.Cancel)
				return;
			m_states[state.Name] = state;

			List<StateChangeHandler> handlers;
			if (m_subscribers.TryGetValue(state.Name, out handlers))
				foreach (StateChangeHandler handler in handlers.ToArray())
					if (!state.IsIgnored(handler))
						handler(state);

			ApplyRules(GetRules(m_postRules, name, "statePostRule"), ref state);
		}

		private static RuleResult ApplyRules(List<StateRuleBase> rules, ref StateBase state)
		{
			foreach (StateRuleBase rule in rules)
			{
				RuleResult result = rule.Apply(ref state);
				if (result == RuleResult.Handled || result == RuleResult.Cancel)
					return result;
			}
			return RuleResult.Ok;
		}

		/// <summary>
		/// The rules of a state from the registry's state nodes, created once with their package and
		/// priority and sorted by priority (0 first).
		/// </summary>
		private List<StateRuleBase> GetRules(Dictionary<string, List<StateRuleBase>> cache, string stateName, string nodeName)
		{
			List<StateRuleBase> rules;
			if (cache.TryGetValue(stateName, out rules))
				return rules;
			rules = new List<StateRuleBase>();
			cache[stateName] = rules;
			CRegistryServiceProvider rsp = CServiceManager.IsInitialized && CServiceManager.Instance.ServiceWrappers.Contains("CRegistryServiceProvider")
				? (CRegistryServiceProvider)CServiceManager.Instance.Services[typeof(CRegistryServiceProvider)] : null;
			if (rsp == null)
				return rules;
			foreach (CRegistryNode package in rsp.SelectNodes("//applicationPackages/package"))
				foreach (CRegistryNode node in package.SelectNodes("states/state[@id='" + stateName + "']/" + nodeName))
				{
					try
					{
						Type type = ReflectionHelper.GetTypeFromAssembly(node.Attributes["assembly"], node.Attributes["class"]);
						rules.Add((StateRuleBase)Activator.CreateInstance(type, System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.NonPublic,
							null, new object[] { package.Attributes["id"], int.Parse(node.Attributes["priority"]) }, null));
					}
					catch (Exception ex)
					{
						CReports.ReportError(ex);
					}
				}
			rules.Sort(delegate(StateRuleBase a, StateRuleBase b) { return a.Priority.CompareTo(b.Priority); });
			return rules;
		}

		public StateBase GetState(Type stateType)
		{
			return GetState(stateType.Name);
		}

		public StateBase GetState(string stateName)
		{
			StateBase state;
			return m_states.TryGetValue(stateName, out state) ? state : null;
		}

		public void SubscribeState(StateChangeHandler handler, Type stateType)
		{
			SubscribeState(handler, stateType.Name, false);
		}

		public void SubscribeState(StateChangeHandler handler, Type stateType, bool notifyCurrent)
		{
			SubscribeState(handler, stateType.Name, notifyCurrent);
		}

		public void SubscribeState(StateChangeHandler handler, string stateName)
		{
			SubscribeState(handler, stateName, false);
		}

		/// <summary>
		/// Subscribes handler to a state; with notifyCurrent the handler is called at once with the
		/// state's current value, if it has one.
		/// </summary>
		public void SubscribeState(StateChangeHandler handler, string stateName, bool notifyCurrent)
		{
			List<StateChangeHandler> handlers;
			if (!m_subscribers.TryGetValue(stateName, out handlers))
				m_subscribers[stateName] = handlers = new List<StateChangeHandler>();
			handlers.Add(handler);
			StateBase current = GetState(stateName);
			if (notifyCurrent && current != null)
				handler(current);
		}

		public void UnsubscribeState(StateChangeHandler handler, Type stateType)
		{
			UnsubscribeState(handler, stateType.Name);
		}

		public void UnsubscribeState(StateChangeHandler handler, string stateName)
		{
			List<StateChangeHandler> handlers;
			if (m_subscribers.TryGetValue(stateName, out handlers))
				handlers.Remove(handler);
		}

		/// <summary>
		/// Forgets the states and subscribers; the instance stays reachable for the windows that
		/// unsubscribe while the services stop.
		/// </summary>
		public void Dispose()
		{
			m_states.Clear();
			m_subscribers.Clear();
		}
	}
}
