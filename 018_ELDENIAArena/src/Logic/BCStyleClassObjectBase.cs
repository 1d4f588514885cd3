using System;
using System.Collections;
using System.Collections.Generic;
using ELDENIA.Arena;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Managers;
using ELDENIA.ADK.UI.RenderClasses;
using ELDENIA.ADK.UI.Services;
using ELDENIA.DataStore.Engine;
using ELDENIA.DataStore.Common;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// Defines a base class for business class objects associated with a SceneNodeTemplateTable rows or components thereof.
    /// </summary>
    public abstract class BCStyleClassObjectBase : ELDENIA.ADK.UI.BusinessClasses.BCExplorerBase, ELDENIA.ADK.UI.IActionHistoryContext
    {
        private PGWStyleClassBase m_pgw;
        protected CDataAccessServiceProvider m_DataService;
        protected ArenaServiceProvider m_ArenaService;
        /// <summary>
        /// Null until SetHistoryContext is called. Every IActionHistoryContext member below
        /// forwards to it, so calling them before then throws NullReferenceException.
        /// </summary>
        protected IActionHistoryContext m_historyContext;
        protected bool m_isSelected;

        public BCStyleClassObjectBase(DataMemberInfo data)
            : base(data.Data)
        {
            m_DataService = CDataAccessServiceProvider.Instance;
            m_ArenaService = ArenaServiceProvider.Instance;
        }

        /// <summary>
        /// Editing needs both conditions at once: the document must be in Modifiable mode and the
        /// simulation must be stopped.
        /// </summary>
        protected virtual bool IsEditable
        {
            get
            {
                return this.GetEditMode(m_DataService.DocumentPort.DocumentEditMode) == EditMode.Modifiable &&
                    m_ArenaService.IsSimulationStopped();
            }
        }

        public override RCBase GetRenderClass(object sender, IconDisplayFormat iconFormat, bool updateImmediately)
        {
            return new RCStyleClassObject(this, iconFormat, updateImmediately, sender);
        }

        public event Action<BCStyleClassObjectBase> SelectedChanged;
        protected virtual void OnSelectedChanged()
        {
            if (SelectedChanged != null)
            {
                SelectedChanged(this);
            }
        }

        /// <summary>
        /// Gets the PGW for this object.
        /// </summary>
        public PGWStyleClassBase PGWObject
        {
            get
            {
                // Created on first access only. The read-only flag is taken from the two
                // Edgtr.Inst flags at that moment and is not re-evaluated on later calls.
                if (m_pgw == null)
                {
                    // Casts the base editor, so the cast throws if the base supplies an editor of
                    // another type.
                    m_pgw = (PGWStyleClassBase)base.PropertyEditor;
                    m_pgw.IsReadOnly = Edgtr.Inst.Bed || Edgtr.Inst.Red;
                }

                return m_pgw;
            }
        }
        public void SetHistoryContext(IActionHistoryContext historyContext)
        {
            m_historyContext = historyContext;
        }

        #region BCExplorerBase
        /// <summary>
        /// The setter raises SelectedChanged on every assignment, even when the value does not
        /// change.
        /// </summary>
        public virtual bool Selected
        {
            set 
            {
                m_isSelected = value;
                OnSelectedChanged();
            }
            get 
            {
                return m_isSelected; 
            }
        }

        /// <summary>
        /// Gets the PGW for this object.
        /// </summary>
        public override IPropertyEditor PropertyEditor
        {
            get
            {
                // PGWObject reads base.PropertyEditor rather than this override, so this does not
                // recurse.
                return PGWObject;
            }
        }

        /// <summary>
        /// Is called to get children.
        /// </summary>
        public override BCExplorerBase[] GetChildren()
        {
            // Null rather than an empty array.
            return null;
        }

        /// <summary>
        /// Indicates if the property editor for an object be initialized upon insert into Explorer.
        /// </summary>
        public override bool OpenEditorOnInsert
        {
            get { return false; }
        }

        /// <summary>
        /// Get value used to sort objects into the edit manager tree. Derived types should override 
        /// this (lower values are put higher in the tree).
        /// </summary>
        public override int SortingPriority
        {
            get
            {
                // Lower sorts higher, so this base value of 1 places these above types such as
                // BCTransporter, which returns 5.
                return 1; // first one in list
            }
        }
        public override IComparer Comparer
        {
            get
            {
                return null;// use the default comparer for sorting children of this object.
            }
        }

        /// <summary>
        /// Get the string ID used to identify the explorer type that the object type will appear in.
        /// </summary>
        public override string ExplorerID
        {
            get { return "EditorExplorerToolWindow"; }
        }
        #endregion
        #region IActionHistoryContext
        /// <summary>
        /// This member and the rest of this region require SetHistoryContext to have been called
        /// first.
        /// </summary>
        public bool IsHistoryEnabled
        {
            get
            {
                return m_historyContext.IsHistoryEnabled;
            }
        }

        public ActionHistory History
        {
            get
            {
                return m_historyContext.History;
            }
        }
        public ActionHistoryPath GetRootPath()
        {
            return m_historyContext.GetRootPath();
        }

        public object GetContextByRootPath(ActionHistoryPath path)
        {
            return m_historyContext.GetContextByRootPath(path);
        }
        #endregion
    }
}
