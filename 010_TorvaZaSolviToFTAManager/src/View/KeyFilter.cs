using System.IO;
using System.Windows.Forms;

namespace TorvaZa.SolviTo.FTAManager.View
{
    /// <summary>
    /// KeyPress filters for text boxes: characters not allowed in a path or a file name are
    /// swallowed.
    /// </summary>
    internal static class KeyFilter
    {
        public static void FilePath(object sender, KeyPressEventArgs e)
        {
            if (!char.IsControl(e.KeyChar) && (e.KeyChar == '/' || Path.GetInvalidPathChars().Contains(e.KeyChar) || "*?\"<>|".IndexOf(e.KeyChar) >= 0))
            {
                e.Handled = true;
            }
        }

        public static void FileName(object sender, KeyPressEventArgs e)
        {
            if (!char.IsControl(e.KeyChar) && ("\\/:*?\"<>|".IndexOf(e.KeyChar) >= 0 || Path.GetInvalidPathChars().Contains(e.KeyChar)))
            {
                e.Handled = true;
            }
        }

        private static bool Contains(this char[] chars, char c)
        {
            return System.Array.IndexOf(chars, c) >= 0;
        }
    }
}
