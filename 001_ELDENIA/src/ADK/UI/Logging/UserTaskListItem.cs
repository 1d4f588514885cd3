/*
 * User tasks are always stored with the document, their description can always be edited, and they
 * show the UserTask icon; CreateFromXml also falls back to this class when a stored class name
 * cannot be resolved.
 */
using ELDENIA.ADK.UI.Navigation;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Logging
{
	/// <summary>
	/// A task the user wrote into the task list; kept with the document.
	/// </summary>
	[TaskListItemType]
	public class UserTaskListItem : TaskListItemBase
	{
		public UserTaskListItem(string description, TaskListItemPriority priority, bool isChecked)
			: this(description, priority, isChecked, null)
		{
		}

		/// <summary>
		/// This four-argument signature is the one CreateFromXml invokes through Activator when it
		/// rebuilds a stored item.
		/// </summary>
		public UserTaskListItem(string description, TaskListItemPriority priority, bool isChecked, NavigationInfo navigationInfo)
			: base(description, priority, isChecked, navigationInfo)
		{
		}

		public override bool IsPersistent
		{
			get { return true; }
		}

		public override bool CanChangeDescription
		{
			get { return true; }
		}

		public override string IconKey
		{
			get { return "UserTask"; }
		}
	}
}
