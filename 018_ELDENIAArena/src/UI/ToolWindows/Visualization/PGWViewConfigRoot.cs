/*
 * Property-grid wrapper for a view-configuration root that reads and writes the List of the
 * underlying VDCViewConfigRoot. The property is hidden from the grid. A change to List is tagged
 * as a display modification before base handling runs.
 */
using System.Collections.Generic;
using System.ComponentModel;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.Utility;
using ELDENIA.DataStore.Engine;
using ELDENIA.Arena.Logic;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization {
     #region ViewConfig_bds
    /// <summary>
    /// Summary description for PGWViewConfigRoot.
    /// </summary>
    [PropertyWrapperClassAttribute("ELDENIA.Arena.Logic.VDCViewConfigRoot")]
    public class PGWViewConfigRoot : PGWViewConfig {

        /// <summary>
        /// Constructor for the PGWViewConfigRoot class.
        /// </summary>
        public PGWViewConfigRoot(BCExplorerBase bcObj, bool readOnly) : base(bcObj, readOnly) {
        }

        #region Public Properties
        [Browsable(false)]
        public DisplayList List {
            // Casts UnderlyingData on each access, so the wrapped object must hold a
            // VDCViewConfigRoot.
            get { return ((VDCViewConfigRoot)m_BCBaseObject.UnderlyingData).List; }
            set{ ((VDCViewConfigRoot)m_BCBaseObject.UnderlyingData).List = value; }
        }
        #endregion

        #region Protected Methods
        protected override void OnPropertyChanged(PropertyChangedArgs args) {
            // Compares against the literal property name, so a rename of List would make this
            // check stop matching.
            if (args.PropertyName == "List") {
                args.ModificationType = ModificationType.Display;
            }
            base.OnPropertyChanged(args);
        }
        #endregion
    }
    #endregion
}
