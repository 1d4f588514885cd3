using System;
using System.Reflection;
using System.Resources;

namespace ELDENIA.Infrastructure
{
    /// <summary>
    /// Reads a string of an assembly's string table, falling back to a default text when the table
    /// or the string is not there.
    /// </summary>
    public static class ResourceReader
    {
        public static string GetResourceString(string baseName, Assembly assembly, string name, string defaultValue)
        {
            try
            {
                string value = new ResourceManager(baseName, assembly).GetString(name);
                return value ?? defaultValue;
            }
            catch (MissingManifestResourceException)
            {
                return defaultValue;
            }
        }
    }
}
