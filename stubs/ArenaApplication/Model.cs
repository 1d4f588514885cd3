// Part of the simulation program's stand-in: an open model (Arena.Model) with its run state, run modes and run
// control. Go runs replications of the BankModel; the program's status notifications tell of each step
// (type 100: 38 start over done, 13 replication end, 25 simulation end, 20 step done).
using System;

namespace ArenaApplication
{
    public partial class Model : Arena.Model
    {
        internal readonly BankModel Bank;
        internal readonly Siman Siman;
        private readonly ModelLogic m_logic = new ModelLogic();
        private Arena.smStateType m_state = Arena.smStateType.smStateModelEdit;
        private int m_repsDone;

        public Model(BankModel bank)
        {
            Bank = bank;
            Siman = new Siman(this);
        }

        public string Name { get { return Bank.Name; } }
        public string FullName { get { return Bank.FullName; } }
        public Arena.smStateType State { get { return m_state; } }
        public int PreviousReplications { get; set; }
        /// <summary>The demo limit of the simulation program: models of more than 150 modules; this one has 9.</summary>
        public bool AreDemoLimitsExceeded { get { return 9 > 150; } }
        public bool QuietMode { get; set; }
        public bool BatchMode { get; set; }
        public bool PauseBetweenReplications { get; set; }
        public bool RunInFullScreenMode { get; set; }
        public Arena.SIMAN SIMAN { get { return Siman; } }
        public Arena.ModelLogic ModelLogic { get { return m_logic; } }

        /// <summary>Number of replications run since the last start over.</summary>
        public int ReplicationsDone { get { return m_repsDone; } }

        public void StartOver()
        {
            m_state = Arena.smStateType.smStateInitialized;
            m_repsDone = 0;
            Siman.ResetRun();
            Application.Notify(100, 38, "");
        }

        public void End()
        {
            m_state = Arena.smStateType.smStateModelEdit;
            m_repsDone = 0;
        }

        public void Step()
        {
            if (m_state == Arena.smStateType.smStateModelEdit) StartOver();
            m_state = Arena.smStateType.smStateStepComplete;
            Application.Notify(100, 20, "");
        }

        /// <summary>
        /// Runs replications: one when it pauses between replications, else up to the maximum. Each replication starts
        /// from the initial values and capacities.
        /// </summary>
        public void Go(Arena.smGoType goType = Arena.smGoType.smGoWait)
        {
            if (m_state == Arena.smStateType.smStateModelEdit) StartOver();
            m_state = Arena.smStateType.smStateRunning;
            do
            {
                m_repsDone++;
                Siman.RunReplication(PreviousReplications + m_repsDone);
                if (m_repsDone >= Siman.RunMaximumReplications)
                {
                    m_state = Arena.smStateType.smStateRunComplete;
                    Application.Notify(100, 25, "");
                    return;
                }
                m_state = Arena.smStateType.smStateReplicationComplete;
                Application.Notify(100, 13, "");
            } while (!PauseBetweenReplications && m_state == Arena.smStateType.smStateReplicationComplete);
        }

        public void FastForward(Arena.smGoType goType = Arena.smGoType.smGoWait) { Go(goType); }

        public void Pause() { m_state = Arena.smStateType.smStateUserInterrupt; }

        public void Activate() { }

        void Arena.IModel.Go(Arena.smGoType goType) { Go(goType); }
        void Arena.IModel.FastForward(Arena.smGoType goType) { FastForward(goType); }
        void Arena.IModel.End() { End(); }
        void Arena.IModel.Step() { Step(); }
        void Arena.IModel.StartOver() { StartOver(); }
        void Arena.IModel.Pause() { Pause(); }
        void Arena.IModel.Activate() { Activate(); }
    }
}
