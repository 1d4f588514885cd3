using System;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// How a LayoutPanel changed: split in two, merged back, a control put in or taken out, or a
    /// control moved to another panel.
    /// </summary>
    public enum LayoutChangeType
    {
        Split,
        Merge,
        ControlAdded,
        ControlRemoved,
        PanelMove
    }
}
