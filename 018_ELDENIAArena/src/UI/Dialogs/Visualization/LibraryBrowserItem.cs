using System;

namespace ELDENIA.Arena.UI.Dialogs.Visualization
{
    /// <summary>
    /// A resource chosen in the LibraryBrowserDialog: its name and the library object it came from.
    /// </summary>
    public class LibraryBrowserItem
    {
        public LibraryBrowserItem(string name, object data)
        {
            Name = name;
            Data = data;
        }

        public string Name { get; private set; }

        public object Data { get; private set; }
    }
}
