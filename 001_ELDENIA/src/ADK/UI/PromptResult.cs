namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// The user's answer to a prompt about unapplied changes.
	/// </summary>
	public enum PromptResult
	{
		/// <summary>Apply the changes.</summary>
		OK,
		/// <summary>Go on without applying them.</summary>
		Continue,
		/// <summary>Stop the action that asked.</summary>
		Cancel
	}
}
