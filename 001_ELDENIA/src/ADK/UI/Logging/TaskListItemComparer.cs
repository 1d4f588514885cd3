using System.Collections;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI.Logging
{
	/// <summary>
	/// Orders the rows of the task list: the template row (no task in its Tag) first, then the
	/// tasks by priority, high first; tasks of equal priority keep their order.
	/// </summary>
	public class TaskListItemComparer : IComparer
	{
		public int Compare(object x, object y)
		{
			TaskListItemBase a = ((ListViewItem)x).Tag as TaskListItemBase;
			TaskListItemBase b = ((ListViewItem)y).Tag as TaskListItemBase;
			if (a == null || b == null)
				return (a == null ? 0 : 1) - (b == null ? 0 : 1);
			int result = ((int)b.Priority).CompareTo((int)a.Priority);
			return result != 0 ? result : ((ListViewItem)x).Index.CompareTo(((ListViewItem)y).Index);
		}
	}
}
