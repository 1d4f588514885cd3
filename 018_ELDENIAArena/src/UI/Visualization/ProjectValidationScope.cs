using System;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// Who asked for a project validation: the user (Manual), which runs every check, or the system
    /// before a run (System), which may skip the costly ones.
    /// </summary>
    public enum ProjectValidationScope
    {
        Manual,
        System
    }
}
