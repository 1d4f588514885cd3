using System;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// Handed to the do and undo steps of an action: whether the step runs for the first time or again.
    /// </summary>
    public class ActionState
    {
        private bool m_isFirstRun;
        private bool m_isUndo;

        public ActionState(bool isFirstRun, bool isUndo)
        {
            m_isFirstRun = isFirstRun;
            m_isUndo = isUndo;
        }

        public bool IsFirstRun
        {
            get { return m_isFirstRun; }
        }

        public bool IsUndo
        {
            get { return m_isUndo; }
        }
    }
}
