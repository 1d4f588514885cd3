/*
 * Severity of a store notification: information, warning or error.
 */
namespace ELDENIA.DataStore.Engine
{
	public enum NotifyTypeEnum
	{
		Information = 0,
		Warning = 1,
		Error = 2,
	}
}
