using System;
using System.ComponentModel;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    /// <summary>
    /// Base property-grid wrapper of the style class editor's objects (the style class and its
    /// states). Its edits go into the history of the style class editor that it is built with.
    /// </summary>
    public class PGWStyleClassBase : PGWBase, IActionHistoryContext
    {
        public const string PROPERTY_NAME = "Name";

        protected IActionHistoryContext m_historyContext;

        public PGWStyleClassBase(IActionHistoryContext historyContext, bool readOnly)
            : base(historyContext as ELDENIA.ADK.UI.BusinessClasses.BCBase, readOnly)
        {
            m_historyContext = historyContext;
        }

        /// <summary>
        /// Shows a state's values again after its property changed elsewhere (e.g. the style class's
        /// mesh file). Only a state's wrapper has anything to update.
        /// </summary>
        public virtual void UpdateProperties(SceneNodeState state, string propertyName, bool sendNotification)
        {
        }

        /// <summary>
        /// Splits a state into the sub-states that the simulation knows for it (state wrappers only).
        /// </summary>
        public virtual void ActionCreateSubStates()
        {
        }

        /// <summary>
        /// Merges a sub-state's siblings back into it (state wrappers only).
        /// </summary>
        public virtual void ActionMergeSubStates()
        {
        }

        #region IActionHistoryContext

        [Browsable(false)]
        public bool IsHistoryEnabled
        {
            get { return m_historyContext != null && m_historyContext.IsHistoryEnabled; }
        }

        [Browsable(false)]
        public ActionHistory History
        {
            get { return m_historyContext.History; }
        }

        public virtual ActionHistoryPath GetRootPath()
        {
            return m_historyContext.GetRootPath();
        }

        public virtual object GetContextByRootPath(ActionHistoryPath path)
        {
            return m_historyContext.GetContextByRootPath(path);
        }

        #endregion
    }
}
