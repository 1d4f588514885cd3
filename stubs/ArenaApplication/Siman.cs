// Part of the simulation program's stand-in: the model's SIMAN data (Arena.SIMAN): run settings, symbol numbers,
// initial and current values of variables and resource capacities, and the statistics of the last replication.
using System;

namespace ArenaApplication
{
    public partial class Siman : Arena.SIMAN
    {
        private readonly Model m_model;
        private readonly double[] m_initialVars, m_vars, m_initialCap, m_cap;
        private BankModel.Results m_results = new BankModel.Results();

        internal Siman(Model model)
        {
            m_model = model;
            m_initialVars = (double[])model.Bank.InitialVariables.Clone();
            m_vars = (double[])m_initialVars.Clone();
            m_initialCap = (double[])model.Bank.InitialCapacity.Clone();
            m_cap = (double[])m_initialCap.Clone();
            RunEndTime = 480;
            RunMaximumReplications = 1;
            VariableArrayValue = new IndexedValue(m_vars);
            InitialVariableArrayValue = new IndexedValue(m_initialVars);
            ResourceCapacityFractional = new IndexedValue(m_cap);
            InitialResourceCapacityFractional = new IndexedValue(m_initialCap);
        }

        public string OptQuestInfo { get { return m_model.Bank.OptQuestInfo(); } }
        public double RunEndTime { get; set; }
        public int RunMaximumReplications { get; set; }
        public bool InitializeStatisticsBetweenReplications { get; set; }
        public Arena.SIMANIndexedValue VariableArrayValue { get; private set; }
        public Arena.SIMANIndexedValue InitialVariableArrayValue { get; private set; }
        public Arena.SIMANIndexedValue ResourceCapacityFractional { get; private set; }
        public Arena.SIMANIndexedValue InitialResourceCapacityFractional { get; private set; }

        public int SymbolNumber(string symbolString, int index1 = 0, int index2 = 0) { return m_model.Bank.SymbolNumber(symbolString, index1, index2); }
        /// <summary>
        /// Only the served counter has a value in this stub, and any other counter number gives 0,
        /// whereas Arena reports the value of whichever counter is asked for from the run.
        /// </summary>
        public int CounterValue(int counterNumber) { return counterNumber == BankModel.ServedCounter ? m_results.Served : 0; }
        public double TallyAverage(int tallyNumber) { return tallyNumber == BankModel.WaitTally ? m_results.WaitAverage : 0; }
        public double DStatAverage(int dstatNumber) { return dstatNumber == BankModel.UtilizationDStat ? m_results.Utilization : 0; }
        /// <summary>
        /// Gives 0 for every continuous statistic in this stub, whatever number is passed, unlike
        /// Arena, which returns the time average recorded for that statistic in the run.
        /// </summary>
        public double CStatAverage(int cstatNumber) { return 0; }
        public double OutputStatisticValue(int outputNumber) { return outputNumber == BankModel.CostOutput ? m_results.TotalCost : 0; }

        /// <summary>A new run starts from the initial values.</summary>
        internal void ResetRun()
        {
            Array.Copy(m_initialVars, m_vars, m_vars.Length);
            Array.Copy(m_initialCap, m_cap, m_cap.Length);
            m_results = new BankModel.Results();
        }

        /// <summary>One replication from the current values; its responses become the statistics.</summary>
        internal void RunReplication(int replication)
        {
            m_results = m_model.Bank.Run(m_cap, m_vars, RunEndTime, replication);
            m_vars[BankModel.BalkedVariable] = m_results.Balked;
        }

        int Arena.ISIMAN.SymbolNumber(string symbolString, int index1, int index2) { return SymbolNumber(symbolString, index1, index2); }
        int Arena.ISIMAN.CounterValue(int counterNumber) { return CounterValue(counterNumber); }
        double Arena.ISIMAN.TallyAverage(int tallyNumber) { return TallyAverage(tallyNumber); }
        double Arena.ISIMAN.DStatAverage(int dstatNumber) { return DStatAverage(dstatNumber); }
        double Arena.ISIMAN.CStatAverage(int cstatNumber) { return CStatAverage(cstatNumber); }
        double Arena.ISIMAN.OutputStatisticValue(int outputNumber) { return OutputStatisticValue(outputNumber); }
        double Arena.ISIMAN.get_RunMaximumReplications() { return RunMaximumReplications; }
        void Arena.ISIMAN.set_RunMaximumReplications(int retval) { RunMaximumReplications = retval; }
        double Arena.ISIMAN.get_VariableArrayValue(int index) { return m_vars[index]; }
        void Arena.ISIMAN.set_VariableArrayValue(int index, double retval) { m_vars[index] = retval; }
        void Arena.ISIMAN.set_InitialVariableArrayValue(int index, double p1) { m_initialVars[index] = p1; }
        double Arena.ISIMAN.get_ResourceCapacityFractional(int resourceNumber) { return m_cap[resourceNumber]; }
        void Arena.ISIMAN.set_ResourceCapacityFractional(int resourceNumber, double capacity) { m_cap[resourceNumber] = capacity; }
        void Arena.ISIMAN.set_InitialResourceCapacityFractional(int resourceNumber, double p1) { m_initialCap[resourceNumber] = p1; }

        private sealed class IndexedValue : Arena.SIMANIndexedValue
        {
            private readonly double[] m_values;
            public IndexedValue(double[] values) { m_values = values; }
            public double this[int index] { get { return m_values[index]; } set { m_values[index] = value; } }
        }
    }
}
