#region [rgn] Security (Enumerations) [010]

// ----------------------------------------------------------------------
// Security Enumerations
// ----------------------------------------------------------------------

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Indicates whether Registry content is stored as raw Xml text or encrypted Xml data.
	/// </summary>
	public enum RegistryFormat
	{
		/// <summary>
		/// XML format.
		/// </summary>
		XML = 0,
		/// <summary>
		/// Encrypted format.
		/// </summary>
		Encrypted = 1
	};

    /// <summary>
    /// Receives the key and value of a changed entry; both are untyped objects.
    /// </summary>
    public delegate void DictionaryChange(object key, object value);
}

#endregion  // [rgn] Security (Enumerations) [010]
