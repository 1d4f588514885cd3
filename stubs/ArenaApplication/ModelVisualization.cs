// Part of the simulation program's stand-in: the visualization of a model (IVisualization of part 017). It hands out
// the model's animation proxy (its tables) and the names of its objects by list, holds the event channel while a window
// is attached, and ends the run on EndModel.
using System;
using Sdp = ELDENIA.Arena.SimanDataProvider;

namespace ArenaApplication
{
    public partial class ModelVisualization : Sdp.IVisualization
    {
        private readonly Model m_model;
        private readonly AnimationProxy m_proxy;
        private EventChannel m_channel;

        internal ModelVisualization(Model model)
        {
            m_model = model;
            m_proxy = new AnimationProxy(model.Bank);
        }

        /// <summary>The channel of the attached window, or null.</summary>
        internal EventChannel Channel { get { return m_channel; } }

        public double VisualizationSpeed { get; set; }
        public bool RealTimeMode { get; set; }

        public Sdp.IAnimationProxy GetAnimationProxy() { return m_proxy; }

        /// <summary>The names of the model's objects of a list (ids of SimanObjectSpace), from its animation tables; other
        /// lists are empty.</summary>
        public string[] GetSimanObjects(int listId)
        {
            switch ((Sdp.SimanObjectSpace)listId)
            {
                case Sdp.SimanObjectSpace.PicturesList: return m_proxy.PictureTable;
                case Sdp.SimanObjectSpace.QueuesList: return m_proxy.QueueTable;
                case Sdp.SimanObjectSpace.StoragesList: return m_proxy.StorageTable;
                case Sdp.SimanObjectSpace.StationsList: return m_proxy.StationTable;
                case Sdp.SimanObjectSpace.ResourcesList:
                    return Array.ConvertAll(m_proxy.ResourceTable, row => (string)((object[])row)[1]);
                default: return new string[0];
            }
        }

        public Sdp.IModel RunningModel { get { return m_model.IsAnimatedRunActive ? m_model : null; } }

        public void AttachSimulationHandle(int hnd)
        {
            lock (this) { if (m_channel == null) m_channel = new EventChannel(); }
        }

        public void DetachSimulationHandle()
        {
            lock (this) { if (m_channel != null) { m_channel.Dispose(); m_channel = null; } }
        }

        public void EndModel() { m_model.EndAnimatedRun(); }
    }
}
