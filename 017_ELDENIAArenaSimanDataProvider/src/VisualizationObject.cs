/*
 * Wraps an IVisualization COM object and forwards its members to it. Two things are added. First,
 * AnimationProxy lazily creates a cached AnimationProxyObject around the wrapped object's
 * animation proxy. Second, lifetime is controlled explicitly: Attach swaps the wrapped object, and
 * Dispose disposes the proxy wrapper and releases the COM reference with Marshal.ReleaseComObject.
 * After Dispose the wrapped reference is null, so the forwarding members must not be used.
 */
using System;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// The fixed GUID is used as this class's identifier when it is exposed to COM.
    /// </summary>
    [Guid("84FB0294-6DC8-4FAF-B15F-00F74A96D99D")]
    public class VisualizationObject : IVisualization, IDisposable
    {
        /// <summary>
        /// Null after Dispose, or when null was passed in.
        /// </summary>
        private IVisualization m_visualization;
        /// <summary>
        /// Created on the first AnimationProxy access and kept until Attach swaps objects or
        /// Dispose runs.
        /// </summary>
        private AnimationProxyObject m_animationProxy;

        public VisualizationObject(IVisualization visualization)
        {
            m_visualization = visualization;
        }

        /// <summary>
        /// Swaps the wrapped object. A different object releases the previous one and disposes the
        /// cached AnimationProxy, so that it is created again from the new object.
        /// </summary>
        public void Attach(IVisualization visualization)
        {
            // Attaching the same object again keeps both the cached proxy and the COM reference.
            if (!ReferenceEquals(m_visualization, visualization))
            {
                if (m_animationProxy != null)
                {
                    m_animationProxy.Dispose();
                    m_animationProxy = null;
                }

                if (m_visualization != null)
                {
                    // ReleaseComObject decrements the runtime callable wrapper's reference count,
                    // so the old object must not be used through this reference afterwards.
                    Marshal.ReleaseComObject(m_visualization);
                }
            }

            // Assigned in every case, so after Attach the wrapper always forwards to the object
            // just passed in.
            m_visualization = visualization;
        }

        #region IDisposable Members

        /// <summary>
        /// The proxy wrapper is disposed before the object it came from is released. Both fields
        /// are set to null, so a second Dispose does nothing.
        /// </summary>
        public void Dispose()
        {
            if (m_animationProxy != null)
            {
                m_animationProxy.Dispose();
                m_animationProxy = null;
            }

            if (m_visualization != null)
            {
                Marshal.ReleaseComObject(m_visualization);
                m_visualization = null;
            }
        }

        #endregion
        
        #region IVisualization Members

        public AnimationProxyObject AnimationProxy
        {
            get
            {
                // The wrapped object is asked for its proxy only once; later calls return the same
                // wrapper until it is cleared.
                if (m_animationProxy == null)
                {
                    m_animationProxy = new AnimationProxyObject(m_visualization.GetAnimationProxy());
                }
                return m_animationProxy;
            }
        }

        public ISimanObjects SimanObjects
        {
            get { return m_visualization.SimanObjects; }
        }

        public IStatusExpressions StatusExpressions
        {
            get { return m_visualization.StatusExpressions; }
        }

        /// <summary>
        /// The explicit interface method asks the wrapped object each time and returns the raw
        /// proxy, not the cached wrapper.
        /// </summary>
        IAnimationProxy IVisualization.GetAnimationProxy()
        {
            return m_visualization.GetAnimationProxy();
        }

        public IExpressionLookups GetExpressionLookups(IModuleDefinition moduleDefinition)
        {
            return m_visualization.GetExpressionLookups(moduleDefinition);
        }

        public IExpressionReplacements GetExpressionReplacements(IModuleDefinition moduleDefinition)
        {
            return m_visualization.GetExpressionReplacements(moduleDefinition);
        }

        /// <summary>
        /// This setter and the other setters write through to the wrapped object; no copy of these
        /// values is stored here.
        /// </summary>
        public double VisualizationSpeed
        {
            get { return m_visualization.VisualizationSpeed; }
            set { m_visualization.VisualizationSpeed = value; }
        }

        public bool RealTimeMode
        {
            get { return m_visualization.RealTimeMode; }
            set { m_visualization.RealTimeMode = value; }
        }

        public object[] GetCustomExpressions(IModuleDefinition moduleDefinition)
        {
            return m_visualization.GetCustomExpressions(moduleDefinition);
        }

        public string[] GetSimanObjects(int listId)
        {
            return m_visualization.GetSimanObjects(listId);
        }

        public string[] GetSimanObjectsByName(int listId, string name)
        {
            return m_visualization.GetSimanObjectsByName(listId, name);
        }

        public IModel RunningModel
        {
            get { return m_visualization.RunningModel; }
        }

        public object[] GetSimanObjectsByNames(int listId, string[] names)
        {
            return m_visualization.GetSimanObjectsByNames(listId, names);
        }

        public object[] GetModuleDefinitionsCustomExpressions()
        {
            return m_visualization.GetModuleDefinitionsCustomExpressions();
        }

        /// <summary>
        /// The handle is passed unchanged to the wrapped object; DetachSimulationHandle takes no
        /// handle.
        /// </summary>
        public void AttachSimulationHandle(int hnd)
        {
            m_visualization.AttachSimulationHandle(hnd);
        }

        public void DetachSimulationHandle()
        {
            m_visualization.DetachSimulationHandle();
        }

        public object[] GetElements()
        {
            return m_visualization.GetElements();
        }

        public object[] GetModuleLookups()
        {
            return m_visualization.GetModuleLookups();
        }

        /// <summary>
        /// Like the other filter flags below, this one is read from and written to the wrapped
        /// object each time.
        /// </summary>
        public bool FilterMmfStatusExpressions
        {
            get
            {
                return m_visualization.FilterMmfStatusExpressions;
            }
            set
            {
                m_visualization.FilterMmfStatusExpressions = value;
            }
        }

        public bool FilterMmfInternalStatusExpressions
        {
            get
            {
                return m_visualization.FilterMmfInternalStatusExpressions;
            }
            set
            {
                m_visualization.FilterMmfInternalStatusExpressions = value;
            }
        }

        public bool FilterMmfRoutes
        {
            get
            {
                return m_visualization.FilterMmfRoutes;
            }
            set
            {
                m_visualization.FilterMmfRoutes = value;
            }
        }

        public bool FilterMmfResources
        {
            get
            {
                return m_visualization.FilterMmfResources;
            }
            set
            {
                m_visualization.FilterMmfResources = value;
            }
        }

        public bool FilterMmfQueues
        {
            get
            {
                return m_visualization.FilterMmfQueues;
            }
            set
            {
                m_visualization.FilterMmfQueues = value;
            }
        }

        public bool FilterMmfStorages
        {
            get
            {
                return m_visualization.FilterMmfStorages;
            }
            set
            {
                m_visualization.FilterMmfStorages = value;
            }
        }

        public bool FilterMmfTransporters
        {
            get
            {
                return m_visualization.FilterMmfTransporters;
            }
            set
            {
                m_visualization.FilterMmfTransporters = value;
            }
        }

        public bool FilterMmfConveyors
        {
            get
            {
                return m_visualization.FilterMmfConveyors;
            }
            set
            {
                m_visualization.FilterMmfConveyors = value;
            }
        }

        public bool FilterMmfEntities
        {
            get
            {
                return m_visualization.FilterMmfEntities;
            }
            set
            {
                m_visualization.FilterMmfEntities = value;
            }
        }

        /// <summary>
        /// Forwards the end-of-model call only; the COM reference stays held until Dispose or
        /// Attach releases it.
        /// </summary>
        public void EndModel()
        {
            m_visualization.EndModel();
        }

        #endregion
    }
}
