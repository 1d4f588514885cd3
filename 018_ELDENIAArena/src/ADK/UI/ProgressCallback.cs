using System;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// Work run while a CProgress label is shown; it may change the label's text and cursor.
    /// </summary>
    public delegate void ProgressCallback(CProgress progress);
}
