// Stand-in for the optimization engine's solution (com.qualavan.optquest): the values of the variables of one trial, its
// iteration and replication, and the objective values of its replications.
using System;
using System.Collections.Generic;

namespace com.qualavan.optquest
{
    /// <summary>
    /// SetVariableValue stores each value through its variable's Snap. GetVariableValue gives
    /// decision values as stored. Once Replication exceeds 1, it gives a response's summed value
    /// divided by the count of replication objectives. Key joins the decision values in the owner's
    /// variable order.
    /// </summary>
    public class COptQuestSolution
    {
        internal readonly COptQuestOptimization Owner;
        internal readonly Dictionary<COptQuestVariable, double> Values = new Dictionary<COptQuestVariable, double>();
        internal readonly List<double> RepObjectives = new List<double>();
        internal readonly Dictionary<COptQuestVariable, double> UserSums = new Dictionary<COptQuestVariable, double>();
        internal int Iteration;
        internal int Replication;
        internal bool Feasible = true;
        internal double Objective;
        internal string RepTermination = "";

        internal COptQuestSolution(COptQuestOptimization owner) { Owner = owner; }

        public int GetIteration() { return Iteration; }
        public int GetReplication() { return Replication; }

        public double GetVariableValue(COptQuestVariable var)
        {
            if (var == null) throw new COptQuestException(40, "No such variable.");
            double v;
            if (var.IsDecision || Replication <= 1 || !UserSums.ContainsKey(var))
                return Values.TryGetValue(var, out v) ? v : 0;
            // a response's value is its mean over the replications so far
            return UserSums[var] / Math.Max(1, RepObjectives.Count);
        }

        public void SetVariableValue(COptQuestVariable var, double value)
        {
            if (var == null) throw new COptQuestException(40, "No such variable.");
            Values[var] = var.Snap(value);
        }

        public double GetObjectiveValue() { return Objective; }

        public bool IsFeasible() { return Feasible; }

        public bool IsFeasible(COptQuestStringConstraint constraint)
        {
            return constraint.Holds(n => GetVariableValue(Owner.FindVariable(n)));
        }

        public double GetReplicationStandardDeviation()
        {
            int n = RepObjectives.Count;
            if (n < 2) return 0;
            double mean = 0; foreach (double d in RepObjectives) mean += d; mean /= n;
            double ss = 0; foreach (double d in RepObjectives) ss += (d - mean) * (d - mean);
            return Math.Sqrt(ss / (n - 1));
        }

        public string GetReplicationTerminationReasonString() { return RepTermination; }

        internal COptQuestSolution Copy()
        {
            COptQuestSolution s = new COptQuestSolution(Owner);
            foreach (var kv in Values) s.Values[kv.Key] = kv.Value;
            return s;
        }

        internal string Key()
        {
            List<string> parts = new List<string>();
            foreach (var v in Owner.Variables)
                if (v.IsDecision) parts.Add(Values.ContainsKey(v) ? Values[v].ToString("R") : "");
            return string.Join("|", parts);
        }
    }
}
