using System;

using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// Contains elements of a manager driver.
    /// </summary>
    public class ManagerDriverWrapper : IManagerDriverWrapper, IDisposable
    {
        // internal data
        private string m_filename;
        private string m_classname;
        private int m_driverIndex;

        private IManagerDriver m_driver = null;   // interface pointer
        private bool m_driverStarted = false;  // internal state of the manager driver

        public ManagerDriverWrapper(string fileName, string className, int driverIndex)
        {
            m_filename = fileName;
            m_classname = className;
            m_driverIndex = driverIndex;
        }

        /// <summary>
        /// Allows to create a ManagerDriverWrapper object from the registry node.
        /// </summary>
        /// <param name="node">Registry node to reconstruct. It must contain
        /// a valid definition of a manager driver.</param>
        /// <returns>ManagerDriverWrapper object if succeeds. <code>null</code> is returned
        /// if the node is not a manager driver node or it contains invalid information.</returns>
        public static ManagerDriverWrapper FromRegistryNode(CRegistryNode node)
        {
            ManagerDriverWrapper p = null;

            // Any node with another name yields null, so callers must check the result before use.
            if (node.Name == "managerDriver")
            {
                // Assumes all three attributes are present; a missing or non-numeric driverIndex
                // makes Int32.Parse throw rather than return null.
                p = new ManagerDriverWrapper(
                    node.Attributes["assembly"],
                    node.Attributes["class"],
                    Int32.Parse(node.Attributes["driverIndex"]));
            }

            return p;
        }

        /// <summary>
        /// Allows to create a ManagerDriverWrapper object from a Type object.
        /// </summary>
        /// <param name="type">Type object describing driver type. It cannot be null.</param>
        /// <param name="driverIndex">Index of the driver.</param>
        /// <returns>ManagerDriverWrapper object.</returns>
        public static ManagerDriverWrapper FromType(Type type, int driverIndex)
        {
            // The wrapper keeps the assembly's full path from its location, so the type must come
            // from an assembly loaded from disk.
            return new ManagerDriverWrapper(type.Assembly.Location, type.FullName, driverIndex);
        }

        /// <summary>
        /// Shows whether driver object is started.
        /// </summary>
        public bool IsStarted
        {
            get
            {
                return m_driverStarted;
            }
        }

        /// <summary>
        /// Allows to start the driver object.
        /// </summary>
        public void StartDriver()
        {
            // Check state of the private object pointer.
            if (m_driver == null)
            {
                Type driverType = ReflectionHelper.GetTypeFromAssembly(m_filename, m_classname);

                // A type that cannot be resolved leaves the wrapper unstarted without any error,
                // so callers should check IsStarted afterwards.
                if (driverType != null)
                {
                    try
                    {
                        m_driver = (IManagerDriver)ReflectionHelper.CreateInstance(driverType, null);
                    }
                    catch (System.Reflection.TargetInvocationException ex)
                    {
                        // A stop request raised inside the driver's constructor is unwrapped and
                        // rethrown as a fresh StopManagerExecutionException, so callers can catch
                        // that type directly; any other constructor failure keeps its reflection
                        // wrapper.
                        if (ex.InnerException is StopManagerExecutionException)
                            throw new StopManagerExecutionException();
                        else
                            throw;
                    }

                    if (m_driver != null)
                    {
                        // The started flag is set before manager info is delivered, so if
                        // ReceiveManagerInfo throws, the wrapper still reports started and
                        // StopDriver will dispose the driver.
                        m_driverStarted = true;

                        m_driver.ReceiveManagerInfo(new ELDENIA.ADK.UI.CServiceManager.ManagerInfo(CServiceManager.Instance));
                    }
                }
            }
        }

        /// <summary>
        /// Allows to stop the driver object.
        /// </summary>
        public void StopDriver()
        {
            // Stopping an unstarted wrapper does nothing, so calling it twice, or via Dispose
            // after StopDriver, is harmless.
            if (this.IsStarted)
            {
                try
                {
                    m_driver.Dispose();
                }
                catch (Exception ex)
                {
                    // A failure while disposing is shown to the user rather than propagated, so
                    // StopDriver does not throw from Dispose.
                    CReports.ReportError(ex);
                }
                finally
                {
                    // The reference is cleared even when Dispose fails, so a later StartDriver
                    // creates a fresh instance.
                    ReleaseManagerDriver();
                }
            }
        }

        /// <summary>
        /// Explicit implementation: callers holding the class type must cast to IDisposable or call
        /// StopDriver.
        /// </summary>
        void IDisposable.Dispose()
        {
            StopDriver();
        }

        private void ReleaseManagerDriver()
        {
            // Release pointer
            m_driver = null;

            m_driverStarted = false;
        }

        /// <summary>
        /// Allows to get the instance to the driver object.
        /// </summary>
        public IManagerDriver Driver
        {
            get
            {
                return m_driver;
            }
        }

        /// <summary>
        /// Allows to get the manager driver file name.
        /// </summary>
        public string FileName
        {
            get
            {
                return m_filename;
            }
        }

        /// <summary>
        /// Allows to get the manager driver class name.
        /// </summary>
        public string ClassName
        {
            get
            {
                return m_classname;
            }
        }

        /// <summary>
        /// Allows to get the manager driver index.
        /// </summary>
        public int DriverIndex
        {
            get
            {
                return m_driverIndex;
            }
        }
    }
}
