using System;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// An editor window that shows a layout of panels.
    /// </summary>
    public interface ILayoutPanelEditor
    {
        LayoutPanel Panel { get; }
    }
}
