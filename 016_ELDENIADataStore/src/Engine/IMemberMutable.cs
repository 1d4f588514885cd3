using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// A member of a document that can be changed: what the document root hands out by ID.
	/// </summary>
	public interface IMemberMutable : IMember
	{
	}
}
