using System;
using System.Collections.Generic;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// The undo list of an editor. DoAction runs an action's do step and, when it succeeds, keeps the
    /// action after the last done one (dropping the undone ones). Undo and Redo walk that list.
    /// </summary>
    public class ActionHistory
    {
        private List<ActionHistoryItem> m_items = new List<ActionHistoryItem>();
        private int m_lastDoneIndex = -1;

        public event Action<ActionHistory, ActionHistoryUpdateType> Updated;

        public int Count
        {
            get { return m_items.Count; }
        }

        /// <summary>
        /// Index of the last done action; -1 when every action is undone or none was done.
        /// </summary>
        public int LastDoneIndex
        {
            get { return m_lastDoneIndex; }
        }

        public bool CanUndo
        {
            get { return m_lastDoneIndex >= 0; }
        }

        public bool CanRedo
        {
            get { return m_lastDoneIndex < m_items.Count - 1; }
        }

        public bool DoAction(Func<ActionState, bool> doAction, Func<ActionState, bool> undoAction)
        {
            return DoAction(new ActionHistoryItem(doAction, undoAction));
        }

        public bool DoAction(ActionHistoryItem item)
        {
            if (!item.IsDone && !item.Do(true))
            {
                return false;
            }
            if (m_lastDoneIndex < m_items.Count - 1)
            {
                m_items.RemoveRange(m_lastDoneIndex + 1, m_items.Count - m_lastDoneIndex - 1);
            }
            m_items.Add(item);
            m_lastDoneIndex = m_items.Count - 1;
            OnUpdated(ActionHistoryUpdateType.Added);
            return true;
        }

        public bool Undo()
        {
            if (!CanUndo)
            {
                return false;
            }
            bool result = m_items[m_lastDoneIndex].Undo();
            m_lastDoneIndex--;
            OnUpdated(ActionHistoryUpdateType.StepChanged);
            return result;
        }

        public bool Redo()
        {
            if (!CanRedo)
            {
                return false;
            }
            bool result = m_items[m_lastDoneIndex + 1].Do(false);
            m_lastDoneIndex++;
            OnUpdated(ActionHistoryUpdateType.StepChanged);
            return result;
        }

        public void Clear()
        {
            m_items.Clear();
            m_lastDoneIndex = -1;
            OnUpdated(ActionHistoryUpdateType.Cleared);
        }

        protected void OnUpdated(ActionHistoryUpdateType updateType)
        {
            if (Updated != null)
            {
                Updated(this, updateType);
            }
        }
    }
}
