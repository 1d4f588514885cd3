/*
 * Declares a disposable wrapper that starts and stops an IManagerDriver and reports whether it is
 * started, its index, the driver itself, and its file and class names.
 */
#region Imports

using System;
using ELDENIA.ADK.UI.Diagnostics;
using ELDENIA.ADK.UI.Registration;

#endregion // Imports

namespace ELDENIA.ADK.UI
{
    #region IManagerDriverWrapper

    public interface IManagerDriverWrapper : IDisposable
    {
        #region Constants
        #endregion // Constants

        #region Public Methods

        void StartDriver();

        void StopDriver();
        
        bool IsStarted { get; }

        int DriverIndex { get; }
        
        IManagerDriver Driver { get; }

        string FileName { get; }

        string ClassName { get; }

        #endregion // Public Methods
    }

    #endregion // IManagerDriverWrapper
}
