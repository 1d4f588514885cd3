using System;

namespace ELDENIA.Arena.UI.Editors.Visualization
{
    /// <summary>
    /// Arguments of the thumbnail navigator's events; its handlers read nothing more than the sender.
    /// </summary>
    public class DragItemArgs : EventArgs
    {
    }
}
