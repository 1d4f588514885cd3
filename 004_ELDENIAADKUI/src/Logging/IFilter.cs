/*
 * Contract for filtering an array of log items into another array.
 */
namespace ELDENIA.ADK.UI.Logging
{
	public interface IFilter
	{
		LogItemBase[] FilterItemRange(LogItemBase[] items);
	}
}
