using System;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// The exception represents the failure of graphic engine creation.
    /// </summary>
    public class EngineNotCreatedException : Exception
    {
        #region Ctor
        /// <summary>
        /// Initializes a new instance of the <see cref="EngineNotCreatedException"/> class.
        /// </summary>
        public EngineNotCreatedException()
            : base("The initialization of graphic engine failed!")
        { }
        #endregion

    }
}
