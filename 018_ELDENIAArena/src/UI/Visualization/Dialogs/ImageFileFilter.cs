using System;

namespace ELDENIA.Arena.UI.Visualization.Dialogs
{
    /// <summary>
    /// Builds an open file dialog filter entry, e.g. "Image files (*.png;*.bmp)|*.png;*.bmp".
    /// </summary>
    internal static class ImageFileFilter
    {
        public static string Create(string caption, string[] extensions)
        {
            string[] patterns = new string[extensions.Length];
            for (int i = 0; i < extensions.Length; i++)
                patterns[i] = "*" + extensions[i];
            string list = string.Join(";", patterns);
            return string.Format("{0} ({1})|{1}", caption, list);
        }
    }
}
