/*
 * Attribute carrying a resource file name, set once in the constructor and exposed as
 * ResourceFile.
 */
using System;

namespace ELDENIA.ADK.UI.ToolWindows
{
    public class PGWResourceFileAttribute: System.Attribute
    {
        public PGWResourceFileAttribute(string resourceFile)
        {
            ResourceFile = resourceFile;
        }

        public string ResourceFile { get; private set; }
    }
}
