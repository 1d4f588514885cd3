using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI.Dialogs
{
    /// <summary>
    /// A folder browser kept by name, so each caller reopens it in the folder last chosen there; the
    /// first time it opens in the user's documents folder.
    /// </summary>
    public class FolderBrowserDialogEx
    {
        private static Dictionary<string, FolderBrowserDialogEx> s_instances = new Dictionary<string, FolderBrowserDialogEx>();

        private string m_selectedPath;

        private FolderBrowserDialogEx()
        {
        }

        public static FolderBrowserDialogEx GetInstance(string name)
        {
            FolderBrowserDialogEx dialog;
            if (!s_instances.TryGetValue(name, out dialog))
            {
                dialog = new FolderBrowserDialogEx();
                s_instances[name] = dialog;
            }
            return dialog;
        }

        /// <summary>
        /// The user preferences key naming the first folder; kept for the callers, as no preferences
        /// store is read here.
        /// </summary>
        public string InitialDirectoryUserPreferencesKey { get; set; }

        public string SelectedPath
        {
            get { return m_selectedPath; }
            set { m_selectedPath = value; }
        }

        public DialogResult ShowDialog()
        {
            using (FolderBrowserDialog dialog = new FolderBrowserDialog())
            {
                dialog.SelectedPath = Directory.Exists(m_selectedPath) ? m_selectedPath :
                    Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);
                DialogResult result = dialog.ShowDialog();
                if (result == DialogResult.OK)
                    m_selectedPath = dialog.SelectedPath;
                return result;
            }
        }
    }
}
