namespace ELDENIA.DataStore.Xml
{
	/// <summary>
	/// Holds the namespace that model files import (using ELDENIA.DataStore.Xml) and take no
	/// type from.
	/// </summary>
	internal static class NamespaceDoc
	{
	}
}
