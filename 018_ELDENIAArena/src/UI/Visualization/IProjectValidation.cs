using System;
using System.Collections.Generic;
using ELDENIA.ADK.UI.Logging;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// A business class that checks its part of the design, adding its findings to the task list
    /// items, and prepares for a run.
    /// </summary>
    public interface IProjectValidation
    {
        bool ValidateDesign(ProjectValidationScope scope, ref List<TaskListItemBase> items);
        bool ValidateRuntime(ref List<TaskListItemBase> items);
    }
}
