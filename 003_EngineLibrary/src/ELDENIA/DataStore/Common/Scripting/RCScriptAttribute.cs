using System;

namespace ELDENIA.DataStore.Common.Scripting
{
    /// <summary>
    /// Marks a class as a command script that a script host finds by reflection and runs.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class, Inherited = false)]
    public class RCScriptAttribute : Attribute
    {
    }
}
