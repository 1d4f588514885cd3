namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// What a state rule did with a new state.
	/// </summary>
	public enum RuleResult
	{
		/// <summary>The rule accepted the state; the next rule runs.</summary>
		Ok,
		/// <summary>The rule did nothing with the state; the next rule runs.</summary>
		Continue,
		/// <summary>The rule replaced or changed the state; the next rule runs with the new one.</summary>
		Updated,
		/// <summary>The rule dealt with the state; no further rule runs.</summary>
		Handled,
		/// <summary>The state is refused: it is neither stored nor published.</summary>
		Cancel
	}
}
