using System;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// One undoable action: its do (redo) step and its undo step.
    /// </summary>
    public class ActionHistoryItem
    {
        private Func<ActionState, bool> m_do;
        private Func<ActionState, bool> m_undo;
        private bool m_done;

        public ActionHistoryItem(Func<ActionState, bool> doAction, Func<ActionState, bool> undoAction)
        {
            m_do = doAction;
            m_undo = undoAction;
        }

        /// <summary>
        /// An action whose effect is already in place: adding it to a history does not run it again.
        /// </summary>
        public static ActionHistoryItem CreateDone(Func<ActionState, bool> doAction, Func<ActionState, bool> undoAction)
        {
            ActionHistoryItem item = new ActionHistoryItem(doAction, undoAction);
            item.m_done = true;
            return item;
        }

        public bool IsDone
        {
            get { return m_done; }
        }

        public bool Do(bool firstRun)
        {
            return m_do == null || m_do(new ActionState(firstRun, false));
        }

        public bool Undo()
        {
            return m_undo == null || m_undo(new ActionState(false, true));
        }
    }
}
