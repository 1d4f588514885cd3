using System;
using ELDENIA.ADK.UI.Logging;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// A validation finding in the task list: not saved with the document, text not editable; its
    /// navigation information opens the object it is about.
    /// </summary>
    public class ValidationTaskListItem : TaskListItemBase
    {
        private bool m_isError;

        public ValidationTaskListItem(string description, bool isError, ELDENIA.ADK.UI.Navigation.NavigationInfo navigationInfo)
            : base(description, isError ? TaskListItemPriority.High : TaskListItemPriority.Normal, false, navigationInfo)
        {
            m_isError = isError;
        }

        public bool IsError
        {
            get { return m_isError; }
        }

        public override bool IsPersistent
        {
            get { return false; }
        }

        public override bool CanChangeDescription
        {
            get { return false; }
        }

        public override string IconKey
        {
            get { return m_isError ? "Error" : "Warning"; }
        }
    }
}
