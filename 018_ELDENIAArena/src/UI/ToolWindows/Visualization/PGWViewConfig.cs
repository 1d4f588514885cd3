using System;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    /// <summary>
    /// The PGWViewConfig property grid wrapper class. This class is added to the
    /// element factory by the factory on registration.
    /// </summary>
    /// <seealso cref="PGWBase"/>
    [PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWViewConfig")]
    [PropertyWrapperClass("ELDENIA.Arena3D.Design.ViewConfig")]
    public class PGWViewConfig : PGWBase
    {
        #region Member Variables
        private Arena3D.Design.ViewConfig _data;
        #endregion

        #region Constructor
        /// <summary>
        /// Creates a new <see cref="PGWViewConfig"/> instance.
        /// </summary>
        /// <param name="bcObj">A business class that also inherits from <see cref="IPropertyProvider"/>.
        /// Typically this is a BC derived from the <see cref="BCExplorerBase"/>.</param>
        /// <param name="readOnly">Specifies whether the class is read only.</param>
        public PGWViewConfig(BCExplorerBase bcObj, bool readOnly)
            : base(bcObj, readOnly)
        {
            // The wrapped data may be the view configuration itself or a root item that refers to
            // it; any other type fails construction, so _data is never left null.
            if (m_BCBaseObject.UnderlyingData is ViewConfig)
            { 
                _data = (ViewConfig)m_BCBaseObject.UnderlyingData;
            }
            else if(m_BCBaseObject.UnderlyingData is VDCViewConfigRoot)
            {
                _data = ((VDCViewConfigRoot)m_BCBaseObject.UnderlyingData).RelatedDataObject;
            }
            else
            {
                throw new Exception("Unable to cast data to " + typeof(ViewConfig).FullName);
            }
        }
        #endregion

        #region Properties
        /// <summary>
        /// Shows the business object's name, not a value read from the view configuration.
        /// </summary>
        public string Name
        {
            get
            {
                return m_BCBaseObject.Name;
            }
        }
        #endregion
    }
}
