using System;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// The root panel of the scene's view layout editor.
    /// </summary>
    public class ScenePanel : LayoutPanel
    {
    }
}
