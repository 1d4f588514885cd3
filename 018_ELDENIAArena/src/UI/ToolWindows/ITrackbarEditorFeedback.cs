using System;
using System.ComponentModel;

namespace ELDENIA.Arena.UI.ToolWindows
{
    /// <summary>
    /// A property wrapper that follows the drag of a TrackbarEditor on one of its properties.
    /// </summary>
    public interface ITrackbarEditorFeedback
    {
        void TrackbarEditorValueChanged(ITypeDescriptorContext context, object value, object originalValue, TrackbarEditorFeedbackValueChangeType changeType);
    }
}
