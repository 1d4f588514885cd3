/*
 * Three ways a trigger value is given: default, a fixed value or a range.
 */
namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    using ELDENIA.Arena3D.Design;
    using System;

    public enum TriggerValueType
    {
        Default,
        Fixed,
        Range
    }
}
