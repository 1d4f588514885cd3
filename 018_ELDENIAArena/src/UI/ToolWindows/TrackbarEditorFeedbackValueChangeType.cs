using System;

namespace ELDENIA.Arena.UI.ToolWindows
{
    /// <summary>
    /// What a TrackbarEditor reports to its ITrackbarEditorFeedback owner: the value is being dragged
    /// (Changing; the wrappers also call it Change), or the drag has ended with a new value
    /// (Changed; also called End and BeginChange), which the owner records as one undoable action.
    /// </summary>
    public enum TrackbarEditorFeedbackValueChangeType
    {
        Changing,
        Change = Changing,
        Changed,
        End = Changed,
        BeginChange = Changed
    }
}
