using System;

namespace ELDENIA.DataStore.Engine
{
	public interface IMemberMutable : IMember
	{
	}
}
