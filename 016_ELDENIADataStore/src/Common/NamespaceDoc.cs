namespace ELDENIA.DataStore.Common
{
	/// <summary>
	/// Holds the namespace that model files import (using ELDENIA.DataStore.Common) and take no
	/// type from.
	/// </summary>
	internal static class NamespaceDoc
	{
	}
}
