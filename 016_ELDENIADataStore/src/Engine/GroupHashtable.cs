using System;
using System.Collections;

namespace ELDENIA.DataStore.Engine
{
    /// <summary>
    /// Extends the Hashtable to provide an IDisposable</summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public class GroupHashtable : Hashtable, IDisposable
    {
        #region Methods


        /// <summary>
        /// Starts empty with Hashtable defaults; Dispose never clears entries, so the table stays
        /// usable after a using block.
        /// </summary>
        public GroupHashtable()
        {

        }

        // Public Methods

        /// <summary>
        ///         This is just a blank method to allow this type to alias as IDisposable</summary>
        public void Dispose()
        {
            // Do nothing
        }


        #endregion Methods 
    }
}
