// Part of the simulation program's stand-in: what the 3D animation (part 017) calls on a model through its own copy
// of IModel: run settings and run control. Go and FastForward (smGoReturn: on a thread of the program) run the
// replications with animation, telling each step by a status notification (type 100: 10 run begin, 11 simulation
// begin, 12 replication begin, 13 replication end, 45 clear system between replications, 14 simulation end, 15 run
// end; 21 pause, 22 resume, 71 run speed changed) and sending each event through the visualization's channel while a
// window is attached. Pause holds the run until Go; EndModel ends it.
using System;
using System.Globalization;
using System.Threading;
using Sdp = ELDENIA.Arena.SimanDataProvider;

namespace ArenaApplication
{
    public partial class Model : Sdp.IModel
    {
        private const int Notification = 100;
        private ModelVisualization m_visualization;
        private Sdp.smDefaultReportDisplayOption m_displayDefaultReport = Sdp.smDefaultReportDisplayOption.smAlwaysDisplay;
        private double m_runSpeed = 1.0;
        private DateTime m_startDateTime = new DateTime(2026, 1, 5, 8, 0, 0);
        private bool m_useCurrentStartDateTime;
        private Thread m_animatedRun;
        private readonly ManualResetEvent m_going = new ManualResetEvent(true);
        private volatile bool m_endRequested;

        internal ModelVisualization Visualization
        {
            get { lock (this) { return m_visualization ?? (m_visualization = new ModelVisualization(this)); } }
        }

        internal bool IsAnimatedRunActive { get { Thread t = m_animatedRun; return t != null && t.IsAlive; } }

        string Sdp.IModel.Name { get { return Name; } }
        string Sdp.IModel.FullName { get { return FullName; } }
        /// <summary>Seconds of a frame of the animation.</summary>
        double Sdp.IModel.FrameDelay { get { return 0.05; } }
        Sdp.smTimeUnits Sdp.IModel.BaseTimeUnits { get { return Sdp.smTimeUnits.smMinutes; } set { throw Application.NotInStandIn(); } }
        string Sdp.IModel.HoursPerDay { get { return "24"; } set { throw Application.NotInStandIn(); } }
        DateTime Sdp.IModel.StartDateTime { get { return m_startDateTime; } set { m_startDateTime = value; } }
        bool Sdp.IModel.UseCurrentStartDateTime { get { return m_useCurrentStartDateTime; } set { m_useCurrentStartDateTime = value; } }
        Sdp.smDefaultReportDisplayOption Sdp.IModel.DisplayDefaultReport { get { return m_displayDefaultReport; } set { m_displayDefaultReport = value; } }

        string Sdp.IModel.NumberOfReplications
        {
            get { return Siman.RunMaximumReplications.ToString(CultureInfo.InvariantCulture); }
            set { Siman.RunMaximumReplications = int.Parse(value, CultureInfo.InvariantCulture); }
        }

        string Sdp.IModel.ReplicationLength
        {
            get { return Siman.RunEndTime.ToString(CultureInfo.InvariantCulture); }
            set { Siman.RunEndTime = double.Parse(value, CultureInfo.InvariantCulture); }
        }

        /// <summary>Time units a frame of the animation shows; a change is notified.</summary>
        double Sdp.IModel.RunSpeed
        {
            get { return m_runSpeed; }
            set { m_runSpeed = value; Application.Notify(Notification, 71, ""); }
        }

        void Sdp.IModel.Activate() { Activate(); }
        void Sdp.IModel.Go(Sdp.smGoType goType) { GoAnimated(goType); }
        void Sdp.IModel.FastForward(Sdp.smGoType goType) { GoAnimated(goType); }

        void Sdp.IModel.Pause()
        {
            if (IsAnimatedRunActive && m_going.WaitOne(0))
            {
                m_going.Reset();
                Application.Notify(Notification, 21, "");
            }
        }

        /// <summary>Resumes a paused run, or starts a run of all replications.</summary>
        private void GoAnimated(Sdp.smGoType goType)
        {
            if (IsAnimatedRunActive)
            {
                if (!m_going.WaitOne(0)) { Application.Notify(Notification, 22, ""); m_going.Set(); }
                return;
            }
            m_endRequested = false;
            m_going.Set();
            m_animatedRun = new Thread(AnimatedRun) { Name = "Simulation run", IsBackground = true };
            m_animatedRun.Start();
            if (goType == Sdp.smGoType.smGoWait) m_animatedRun.Join();
        }

        internal void EndAnimatedRun()
        {
            m_endRequested = true;
            m_going.Set();
        }

        private bool SendEvent(byte[] record)
        {
            m_going.WaitOne();
            if (m_endRequested) return false;
            EventChannel channel = Visualization.Channel;
            return channel == null || channel.Write(record) || !m_endRequested;
        }

        private void AnimatedRun()
        {
            m_state = Arena.smStateType.smStateRunning;
            Siman.ResetRun();
            Application.Notify(Notification, 10, "");
            Application.Notify(Notification, 11, "");
            for (int rep = 1; rep <= Siman.RunMaximumReplications && !m_endRequested; rep++)
            {
                if (rep > 1) Application.Notify(Notification, 45, "");
                Application.Notify(Notification, 12, "");
                double[] cap = { 0, Siman.ResourceCapacityFractional[1], Siman.ResourceCapacityFractional[2] };
                double[] vars = { 0, Siman.VariableArrayValue[1], Siman.VariableArrayValue[2], Siman.VariableArrayValue[3] };
                Bank.RunAnimated(cap, vars, Siman.RunEndTime, PreviousReplications + rep, SendEvent);
                m_repsDone = rep;
                Application.Notify(Notification, 13, "");
            }
            Application.Notify(Notification, 14, "");
            m_state = Arena.smStateType.smStateRunComplete;
            Application.Notify(Notification, 15, "");
        }
    }
}
