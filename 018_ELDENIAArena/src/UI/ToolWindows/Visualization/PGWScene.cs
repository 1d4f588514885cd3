/*
 * Presents a Scene's settings as editable properties in the property grid. The constructor forces
 * the wrapper to read-only when editing is not allowed at the moment. The frame-rate and info
 * setters write the value into the scene data and then push it to the live scene view, but only if
 * the scene window is active.
 */
using System.ComponentModel;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena.UI.Services.Visualization;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    [PropertyWrapperClass("ELDENIA.Arena3D.Design.Scene")]
    [PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWScene")]
    public class PGWScene : PGWBase
    {
        #region Constructors

        public PGWScene(BCExplorerBase bcObj, bool readOnly)
            : base(bcObj, readOnly)
        {
            // The && binds tighter than ||. So read-only is forced when a writable wrapper is
            // asked for while the simulation is not stopped, and also whenever
            // ELDENIA.Edgtr.Inst.Red is true, whatever readOnly was.
            if (!readOnly && !ArenaServiceProvider.Instance.IsSimulationStopped() || ELDENIA.Edgtr.Inst.Red)
            {
                IsReadOnly = true;
            }
        }
        #endregion

        #region Properties

        protected Scene Data
        {
            get { return (Scene)m_BCBaseObject.UnderlyingData; }
        }

        [Category("Basic")]
        public bool AutoStart
        {
            get { return Data.AutoStart; }
            set
            {
                if (Data.AutoStart != value)
                {
                    Data.AutoStart = value;
                }
            }
        }

        [Category("Basic")]
        public int MaxFrameRate
        {
            get { return Data.FrameRate; }
            set
            {
                if (Data.FrameRate != value)
                {
                    Data.FrameRate = value;
                }
                // This runs even when the stored rate did not change, so setting the same value
                // again still reapplies it to an active scene window.
                if (Vis3dServiceProvider.Instance.IsSceneWindowActive())
                {
                    Vis3dServiceProvider.Instance.GetSceneWindowInstance().SceneViewManager.SetMaxFrameRate(value);
                }
            }
        }

        [Category("Basic")]
        public bool SceneInfo
        {
            get { return Data.SceneInfo; }
            set { 
                // Unlike AutoStart and MaxFrameRate, this value is assigned without first
                // comparing it to the stored one.
                Data.SceneInfo = value;
                if (Vis3dServiceProvider.Instance.IsSceneWindowActive())
                {
                    Vis3dServiceProvider.Instance.GetSceneWindowInstance().SceneViewManager.SetInfoVisible(value);           
                }
            }
        }
        
        #endregion
    }
}
