// Stand-in for the optimization engine (com.qualavan.optquest.COptQuestOptimization). A real, plain search: it draws
// trial solutions inside the variables' bounds and types (suggested solutions first, then the centre, then random
// points and moves around the best one), skips trials that break constraints on decision variables, calls Evaluate
// for each replication of a trial, keeps the best solutions, and honours the stop rules (iterations, automatic stop,
// user stop) and the replication rules. It records the licence ID that the program hands it and makes none itself.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

namespace com.qualavan.optquest
{
    public class COptQuestOptimization
    {
        internal readonly List<COptQuestVariable> Variables = new List<COptQuestVariable>();
        private readonly List<COptQuestStringConstraint> m_constraints = new List<COptQuestStringConstraint>();
        private readonly List<COptQuestSolution> m_suggested = new List<COptQuestSolution>();
        private readonly List<COptQuestSolution> m_database = new List<COptQuestSolution>();
        private readonly HashSet<string> m_tried = new HashSet<string>();
        private COptQuestObjective m_objective;
        private COptQuestSolution m_current;
        private readonly Random m_random = new Random(12345);

        private int m_licenseID;
        private int m_maxIterations = 100;
        private int m_dataBaseSize = 1000;
        private bool m_useReplications;
        private int m_minReps = 1, m_maxReps = 1;
        private bool m_autoStop;
        private bool m_userControlledStop;
        private double m_objPrecision = 0.0001;
        private bool m_useInfeasibilityIndex;
        private string m_logPath;
        private int m_completed = -1;
        private int m_terminationReason;
        private bool m_stopRequested;
        private bool m_lastReplication;
        private int m_additionalIterations, m_additionalReps, m_additionalRepsSolutions;
        private int m_rankSolutions;
        private double m_rankProbability, m_rankZone;
        private bool m_additionalRepsMode, m_rankMode;
        private int m_sinceImprovement;

        public static string GetVersion() { return "stand-in 1.0"; }

        public void SetLicenseID(int id) { m_licenseID = id; }
        internal int LicenseID { get { return m_licenseID; } }

        public void AddVariable(COptQuestVariable var)
        {
            if (Variables.Any(v => v.Name == var.Name))
                throw new COptQuestException(10, "Duplicate variable name " + var.Name);
            Variables.Add(var);
            if (var.VarKind == COptQuestVariable.Kind.Permutation)
            {
                int k = Variables.Count(v => v.VarKind == COptQuestVariable.Kind.Permutation);
                foreach (var p in Variables.Where(v => v.VarKind == COptQuestVariable.Kind.Permutation)) { p.Lower = 1; p.Upper = k; p.Step = 1; }
            }
        }

        public void AddConstraint(COptQuestStringConstraint constraint)
        {
            constraint.Owner = this;
            m_constraints.Add(constraint);
        }

        public void AddObjective(COptQuestObjective objective)
        {
            objective.Owner = this;
            m_objective = objective;
        }

        public COptQuestSolution CreateSolution() { return new COptQuestSolution(this); }

        public void AddSuggestedSolution(COptQuestSolution solution) { m_suggested.Add(solution); }

        /// <summary>Checks the definition: variables, their expressions, and an objective.</summary>
        public void CheckOptimization()
        {
            if (Variables.Count(v => v.IsDecision) == 0)
                throw new COptQuestException(1, "No decision variables are defined.");
            foreach (var c in m_constraints) c.CheckExpression();
            if (m_objective != null) m_objective.Check();
        }

        internal COptQuestVariable FindVariable(string name)
        {
            foreach (var v in Variables)
                if (string.Equals(v.Name, name, StringComparison.OrdinalIgnoreCase)) return v;
            foreach (var v in Variables)
                if (string.Equals(v.Name.Trim('[', ']'), name.Trim('[', ']'), StringComparison.OrdinalIgnoreCase)) return v;
            throw new COptQuestException(2, "Unknown variable " + name);
        }

        public void LogSolutions(string csvPath) { m_logPath = csvPath; }

        public void SetDataBaseSize(int size) { m_dataBaseSize = size; }
        public int GetDataBaseSize() { return m_dataBaseSize; }
        public void SetMaximumIterations(int n) { m_maxIterations = n; }
        public void SetUseReplications(bool use) { m_useReplications = use; }
        public void SetMaximumReplications(int n) { m_maxReps = Math.Max(1, n); }
        public void SetMinimumReplications(int n) { m_minReps = Math.Max(1, n); }
        public int GetMaximumReplications() { return m_maxReps; }
        public void SetAutoStop(bool autoStop) { m_autoStop = autoStop; }
        public void SetObjPrecision(double precision) { m_objPrecision = precision; }
        /// <summary>
        /// The flag is only stored. Sort ranks every infeasible solution by its objective alone,
        /// while the real engine, with this on, orders infeasible solutions by how far they break
        /// the constraints.
        /// </summary>
        public void SetUseInfeasibilityIndex(bool use) { m_useInfeasibilityIndex = use; }
        public void SetUserControlledStop(bool userStop) { m_userControlledStop = userStop; }
        public void SetAdditionalIterations(int n) { m_additionalIterations = n; }
        public void SetAdditionalReplications(int n) { m_additionalReps = n; }
        public void SetAdditionalReplicationsSolutions(int n) { m_additionalRepsSolutions = n; }
        public void SetRankAndSelectionSolutions(int n) { m_rankSolutions = n; }
        public void SetRankAndSelectionCorrectProbability(double p) { m_rankProbability = p; }
        public void SetRankAndSelectionIndifferenceZone(double z) { m_rankZone = z; }

        /// <summary>Asks the running search to stop after the current trial.</summary>
        public void StopOptimization() { m_stopRequested = true; }

        public bool IsAdditionalReplicationsMode() { return m_additionalRepsMode; }
        public bool IsRankAndSelectionMode() { return m_rankMode; }
        public bool IsLastReplication() { return m_lastReplication; }
        public int GetEvaluateException() { return 9; }
        public int GetTerminationReason() { return m_terminationReason; }
        public int GetNumberofCompletedIterations() { return m_completed; }
        public COptQuestSolution GetCurrentSolution() { return m_current; }

        public COptQuestSolution GetBestSolution()
        {
            if (m_database.Count == 0) throw new COptQuestException(3, "No solutions have been evaluated.");
            return m_database[0];
        }

        /// <summary>The n-th best solution (1 = best): feasible ones first, then by objective.</summary>
        public COptQuestSolution GetNthBestSolution(int n)
        {
            if (n < 1 || n > m_database.Count) throw new COptQuestException(4, "There is no solution " + n + ".");
            return m_database[n - 1];
        }

        public bool IsBestFeasible() { return m_database.Count > 0 && m_database[0].Feasible; }

        public virtual void Evaluate(COptQuestSolution solution) { }
        public virtual void MonitorStatus(COptQuestSolution solution) { }
        public virtual void EfficientFrontier(COptQuestSolution solution) { }

        public void Optimize()
        {
            CheckOptimization();
            if (m_objective == null) throw new COptQuestException(5, "No objective is defined.");
            m_database.Clear();
            m_tried.Clear();
            m_completed = 0;
            m_sinceImprovement = 0;
            m_stopRequested = false;
            if (m_logPath != null) File.WriteAllText(m_logPath, LogHeader());
            Search(m_userControlledStop && !m_autoStop && m_maxIterations <= 0 ? int.MaxValue : m_maxIterations, true);
        }

        /// <summary>More replications of the best solutions, or more iterations of the search.</summary>
        public void OptimizeAdditional()
        {
            m_stopRequested = false;
            if (m_additionalReps > 0)
            {
                m_additionalRepsMode = true;
                try
                {
                    foreach (var s in m_database.Take(Math.Max(1, m_additionalRepsSolutions)).ToList())
                        Replicate(s, s.RepObjectives.Count + m_additionalReps, false);
                }
                finally { m_additionalRepsMode = false; m_additionalReps = 0; }
                Sort();
                m_terminationReason = 1;
            }
            else
            {
                if (m_completed < 0) m_completed = 0;
                Search(m_completed + m_additionalIterations, false);
            }
        }

        /// <summary>Replicates the best solutions up to the maximum number of replications and orders them again.</summary>
        public void RankAndSelect()
        {
            m_stopRequested = false;
            m_rankMode = true;
            try
            {
                // Brings each top solution up to the maximum number of replications. The
                // correct-selection probability and indifference zone are never read here, while
                // the real engine's rank and selection uses them to decide how many replications
                // each solution needs.
                foreach (var s in m_database.Take(Math.Max(1, m_rankSolutions)).ToList())
                    if (s.RepObjectives.Count < m_maxReps) Replicate(s, m_maxReps, false);
            }
            finally { m_rankMode = false; }
            Sort();
            m_terminationReason = 1;
        }

        private void Search(int lastIteration, bool useSuggested)
        {
            var varying = m_constraints.FirstOrDefault(c => c.IsVariable());
            double space = 1;
            foreach (var v in Variables.Where(x => x.IsDecision))
            {
                double c = v.Cardinality();
                space = c < 0 ? double.PositiveInfinity : space * c;
            }
            int suggested = 0;
            m_terminationReason = 1;
            int startIteration = m_completed;
            while (m_completed < lastIteration)
            {
                if (m_stopRequested) { m_terminationReason = 2; break; }
                if (m_autoStop && m_sinceImprovement >= 100) { m_terminationReason = 4; break; }
                if (m_tried.Count >= space) { m_terminationReason = 5; break; }
                if (varying != null)
                {
                    int steps = 5, span = Math.Max(1, (lastIteration - startIteration) / steps);
                    int step = Math.Min(steps - 1, (m_completed - startIteration) / span);
                    varying.CurrentBound = varying.RangeLow + (varying.RangeHigh - varying.RangeLow) * step / (steps - 1);
                }
                COptQuestSolution trial = null;
                while (useSuggested && trial == null && suggested < m_suggested.Count)
                {
                    var s = m_suggested[suggested++];
                    if (!m_tried.Contains(s.Key())) trial = s.Copy();
                }
                if (trial == null) trial = NewTrial();
                if (trial == null) { m_terminationReason = 5; break; }
                m_tried.Add(trial.Key());
                m_completed++;
                trial.Iteration = m_completed;
                var bestBefore = m_database.Count > 0 ? m_database[0] : null;
                double bestObjective = bestBefore != null ? bestBefore.Objective : 0;
                bool bestFeasible = bestBefore != null && bestBefore.Feasible;
                m_database.Add(trial);
                Replicate(trial, m_useReplications ? m_minReps : 1, m_useReplications);
                Keep(trial, bestBefore, bestObjective, bestFeasible);
                if (m_logPath != null) File.AppendAllText(m_logPath, LogLine(trial));
                if (varying != null && (m_completed - startIteration) % Math.Max(1, (lastIteration - startIteration) / 5) == 0 && m_database.Count > 0)
                    EfficientFrontier(m_database[0]);
            }
        }

        /// <summary>Runs replications of a solution up to the given count (or, when varying, until the confidence rule holds).</summary>
        private void Replicate(COptQuestSolution s, int reps, bool varying)
        {
            int target = varying ? Math.Max(m_minReps, m_maxReps) : reps;
            for (int rep = s.RepObjectives.Count + 1; rep <= target; rep++)
            {
                s.Replication = rep;
                m_current = s;
                Evaluate(s);
                foreach (var v in Variables.Where(x => !x.IsDecision))
                {
                    double val; s.Values.TryGetValue(v, out val);
                    double sum; s.UserSums.TryGetValue(v, out sum);
                    s.UserSums[v] = sum + val;
                }
                s.RepObjectives.Add(m_objective.Value(n => { var v = FindVariable(n); double x; s.Values.TryGetValue(v, out x); return x; }));
                s.Objective = s.RepObjectives.Average();
                s.Feasible = m_constraints.All(c => c.Holds(n => s.GetVariableValue(FindVariable(n))));
                Sort();
                bool last = rep == target || m_stopRequested;
                if (varying && !last && rep >= m_minReps && m_objective.ConfidenceType != 0)
                {
                    // Always uses 1.96, the 95% normal factor, whatever level
                    // SetReplicationConfidence was given; the real engine uses the confidence
                    // level asked for.
                    double half = 1.96 * s.GetReplicationStandardDeviation() / Math.Sqrt(rep);
                    if (half <= m_objective.ConfidenceError * Math.Abs(s.Objective) / 100.0 || half == 0) last = true;
                }
                s.RepTermination = last ? (rep == target ? "Maximum replications" : "Confidence reached") : "";
                m_lastReplication = last;
                MonitorStatus(s);
                if (last) break;
            }
        }

        /// <summary>
        /// Trials come only from the centre point, uniform random points, or moves of up to a fifth
        /// of each range around the current best. The real engine picks trials with its own scatter
        /// and tabu search.
        /// </summary>
        private COptQuestSolution NewTrial()
        {
            var decision = Variables.Where(v => v.IsDecision).ToList();
            for (int attempt = 0; attempt < 200; attempt++)
            {
                var s = new COptQuestSolution(this);
                bool centre = m_completed == 0 && attempt == 0;
                bool local = !centre && m_database.Count > 0 && m_random.NextDouble() < 0.6;
                foreach (var v in decision)
                {
                    double value;
                    if (v.VarKind == COptQuestVariable.Kind.Permutation) continue;
                    if (centre) value = (v.Lower + v.Upper) / 2;
                    else if (local)
                    {
                        double b; m_database[0].Values.TryGetValue(v, out b);
                        double width = Math.Max(v.Upper - v.Lower, v.Step);
                        value = b + (m_random.NextDouble() * 2 - 1) * width * 0.2;
                    }
                    else value = v.Lower + m_random.NextDouble() * (v.Upper - v.Lower);
                    s.Values[v] = v.Snap(value);
                }
                var perm = decision.Where(v => v.VarKind == COptQuestVariable.Kind.Permutation).ToList();
                var order = Enumerable.Range(1, perm.Count).OrderBy(i => m_random.Next()).ToList();
                for (int i = 0; i < perm.Count; i++) s.Values[perm[i]] = order[i];
                if (m_tried.Contains(s.Key())) continue;
                bool ok = true;
                foreach (var c in m_constraints)
                    if (!c.HasUserVariables() && !c.Holds(n => s.GetVariableValue(FindVariable(n)))) { ok = false; break; }
                if (ok) return s;
            }
            return null;
        }

        /// <summary>Orders the evaluated trial among the kept solutions and counts the trials since the best improved.</summary>
        private void Keep(COptQuestSolution s, COptQuestSolution before, double bestObjective, bool bestFeasible)
        {
            Sort();
            if (m_database.Count > m_dataBaseSize) m_database.RemoveAt(m_database.Count - 1);
            var after = m_database[0];
            bool better = before == null || (after != before && Math.Abs(after.Objective - bestObjective) > m_objPrecision) || (after.Feasible && !bestFeasible);
            m_sinceImprovement = better ? 0 : m_sinceImprovement + 1;
        }

        private void Sort()
        {
            bool max = m_objective != null && m_objective.Maximize;
            var sorted = m_database.OrderBy(s => s.Feasible ? 0 : 1).ThenBy(s => max ? -s.Objective : s.Objective).ThenBy(s => s.Iteration).ToList();
            m_database.Clear();
            m_database.AddRange(sorted);
        }

        private string LogHeader()
        {
            return "Iteration," + string.Join(",", Variables.Select(v => "\"" + v.Name + "\"")) + ",Objective,Feasible" + Environment.NewLine;
        }

        private string LogLine(COptQuestSolution s)
        {
            return s.Iteration + "," + string.Join(",", Variables.Select(v => s.GetVariableValue(v).ToString(CultureInfo.InvariantCulture)))
                + "," + s.Objective.ToString(CultureInfo.InvariantCulture) + "," + (s.Feasible ? "1" : "0") + Environment.NewLine;
        }
    }
}
