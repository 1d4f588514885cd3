using System;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// Which part of a view configuration an explorer node lists: nothing yet (UNSET), the root
    /// panel, the content of a panel, or no list (None).
    /// </summary>
    public enum DisplayList
    {
        UNSET,
        None,
        Root,
        Content
    }
}
