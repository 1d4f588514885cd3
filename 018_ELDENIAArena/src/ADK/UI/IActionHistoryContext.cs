using System;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// An editor or object whose edits go into an undo history. GetRootPath gives the path of the
    /// context; GetContextByRootPath finds the context of a path again when an action is undone or redone.
    /// </summary>
    public interface IActionHistoryContext
    {
        bool IsHistoryEnabled { get; }
        ActionHistory History { get; }
        ActionHistoryPath GetRootPath();
        object GetContextByRootPath(ActionHistoryPath path);
    }
}
