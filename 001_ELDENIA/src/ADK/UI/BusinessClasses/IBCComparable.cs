using System.Collections;

namespace ELDENIA.ADK.UI.BusinessClasses
{
	/// <summary>
	/// A business object that orders its references with its own comparer.
	/// </summary>
	public interface IBCComparable
	{
		IComparer Comparer { get; }
	}
}
