/*
 * Two empty marker attributes: RLClassAttribute may be placed only on classes and
 * RLMethodAttribute only on methods, as their AttributeUsage settings enforce; neither carries
 * data, so only their presence matters.
 */
using System;
using System.Windows.Forms;
using EngineLibrary;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.ADK.UI.StandardFramework;

namespace ELDENIA.Arena.UI.Visualization
{
    #region RLClassAttribute
    /// <summary>
    /// Mark a class as RL-Class.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class RLClassAttribute : System.Attribute
    {
        #region Constructors
        public RLClassAttribute()
        {
        }
        #endregion
    }
    #endregion

    #region RLMethodAttribute
    /// <summary>
    /// Mark a method as RL-Method
    /// </summary>
    [AttributeUsage(AttributeTargets.Method)]
    public class RLMethodAttribute : System.Attribute
    {
        #region Constructors
        /// <summary>
        /// Parameterless, so it is applied as a bare [RLMethod].
        /// </summary>
        public RLMethodAttribute()
        {
        }
        #endregion
    }
    #endregion
}
