using System;
using System.Text;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// A chain of path segments ("Camera" -> "2") that finds the context of an undoable action again
    /// after the objects it was done on have been rebuilt. Written as "Camera/2".
    /// </summary>
    public class ActionHistoryPath
    {
        private const char SEPARATOR = '/';

        private string m_path;
        private ActionHistoryPath m_next;

        public ActionHistoryPath(string path)
        {
            m_path = path;
        }

        public string Path
        {
            get { return m_path; }
        }

        public ActionHistoryPath Next
        {
            get { return m_next; }
        }

        /// <summary>
        /// Appends next at the end of the chain.
        /// </summary>
        public void SetNext(ActionHistoryPath next)
        {
            ActionHistoryPath last = this;
            while (last.m_next != null)
            {
                last = last.m_next;
            }
            last.m_next = next;
        }

        public static ActionHistoryPath FromString(string path)
        {
            if (path == null)
            {
                return null;
            }
            ActionHistoryPath root = null;
            foreach (string segment in path.Split(SEPARATOR))
            {
                ActionHistoryPath item = new ActionHistoryPath(segment);
                if (root == null)
                {
                    root = item;
                }
                else
                {
                    root.SetNext(item);
                }
            }
            return root;
        }

        public override string ToString()
        {
            StringBuilder sb = new StringBuilder(m_path);
            for (ActionHistoryPath item = m_next; item != null; item = item.m_next)
            {
                sb.Append(SEPARATOR).Append(item.m_path);
            }
            return sb.ToString();
        }
    }
}
