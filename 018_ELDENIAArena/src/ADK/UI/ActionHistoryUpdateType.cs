using System;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// What changed in an ActionHistory. The scene window and the layout editor name the same changes
    /// differently: an action added (New/Added), the current step moved by undo or redo (StepChanged/Undo),
    /// the list cleared (Cleared/ApplyChanges).
    /// </summary>
    public enum ActionHistoryUpdateType
    {
        New,
        Added = New,
        StepChanged,
        Undo = StepChanged,
        Cleared,
        ApplyChanges = Cleared,
        Sealed
    }
}
