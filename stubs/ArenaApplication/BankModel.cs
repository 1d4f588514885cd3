// Part of the simulation program's stand-in: the one model it holds, a small bank, and a real discrete-event run of
// one replication of it. Customers arrive (exponential, mean "Arrival Mean"), wait for a Teller (service exponential,
// mean "Service Mean"(1)); one in five then waits for the Loan Officer (mean "Service Mean"(2)). A customer who finds
// eight or more waiting for a teller leaves ("Customers Balked"). The responses are computed from the control values
// that the run is given: the wait time tally, the served counter, the teller utilization and the total cost.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace ArenaApplication
{
    public partial class BankModel
    {
        public const int TellerResource = 1, LoanOfficerResource = 2;
        public const int ArrivalMeanVariable = 1, ServiceMeanVariable = 2, BalkedVariable = 4;
        public const int WaitTally = 1, ServedCounter = 1, UtilizationDStat = 1, CostOutput = 1;

        public string Name { get { return "Bank"; } }
        public string FullName { get { return "Bank.doe"; } }

        // Symbols: names of resources, variables (first index of each) and statistics.
        private static readonly string[] Resources = { null, "Teller", "Loan Officer" };

        public double[] InitialCapacity = { 0, 2, 1 };
        public double[] InitialVariables = { 0, 2.0, 3.0, 8.0, 0 };

        /// <summary>The description of controls and responses that the optimization tool reads.</summary>
        public string OptQuestInfo()
        {
            StringBuilder x = new StringBuilder("<OptQuestInfo>");
            for (int r = 1; r < Resources.Length; r++)
                x.AppendFormat(CultureInfo.InvariantCulture, "<Resource name=\"{0}\" number=\"{1}\" category=\"Resources\" initialcapacity=\"{2}\"/>", Resources[r], r, InitialCapacity[r]);
            x.AppendFormat(CultureInfo.InvariantCulture, "<VariableControl name=\"Arrival Mean\" number=\"1\" category=\"User Specified\" initialvalue=\"{0}\" {1}/>", InitialVariables[1], Limits(1, 1, 0, 0, 0));
            x.AppendFormat(CultureInfo.InvariantCulture, "<VariableControl name=\"Service Mean\" number=\"\" category=\"User Specified\" initialvalue=\"{0}\" {1}/>", InitialVariables[2], Limits(2, 3, 1, 1, 2));
            x.Append("<VariableResponse name=\"Customers Balked\" number=\"4\" category=\"User Specified\" " + Limits(4, 4, 0, 0, 0) + "/>");
            x.Append("<Tally name=\"Customer.WaitTime\" number=\"1\" category=\"Customer\" datatype=\"Average\" processID=\"\"/>");
            x.Append("<Counter name=\"Customers Served\" number=\"1\" category=\"User Specified\" datatype=\"Value\" processID=\"\"/>");
            x.Append("<DStat name=\"Teller.Utilization\" number=\"1\" category=\"Resource\" datatype=\"Average\" processID=\"\"/>");
            x.Append("<Output name=\"Total Cost\" number=\"1\" category=\"User Specified\" datatype=\"Value\" processID=\"\"/>");
            return x.Append("</OptQuestInfo>").ToString();
        }

        private static string Limits(int start, int end, int dims, int lo, int hi)
        {
            return string.Format("startingvariableindex=\"{0}\" endingvariableindex=\"{1}\" numdimensions=\"{2}\" firstlowerlimit=\"{3}\" firstupperlimit=\"{4}\" secondlowerlimit=\"0\" secondupperlimit=\"0\"", start, end, dims, lo, hi);
        }

        /// <summary>Symbol number of a name (with the array index for arrays), 0 when the model has no such symbol.</summary>
        public int SymbolNumber(string name, int index1, int index2)
        {
            for (int r = 1; r < Resources.Length; r++)
                if (string.Equals(Resources[r], name, StringComparison.OrdinalIgnoreCase)) return r;
            if (string.Equals(name, "Arrival Mean", StringComparison.OrdinalIgnoreCase)) return ArrivalMeanVariable;
            if (string.Equals(name, "Service Mean", StringComparison.OrdinalIgnoreCase) && index1 >= 1 && index1 <= 2) return ServiceMeanVariable + index1 - 1;
            if (string.Equals(name, "Customers Balked", StringComparison.OrdinalIgnoreCase)) return BalkedVariable;
            return 0;
        }

        /// <summary>Results of one replication.</summary>
        public sealed class Results
        {
            public double WaitAverage, Utilization, TotalCost;
            public int Served, Balked;
        }

        /// <summary>Runs one replication of the given length with the given capacities and variable values.</summary>
        public Results Run(double[] capacity, double[] variables, double endTime, int replication)
        {
            Random rnd = new Random(7919 * replication + 17);
            Func<double, double> expo = mean => -Math.Max(mean, 1e-9) * Math.Log(1 - rnd.NextDouble());
            int tellers = Math.Max(0, (int)Math.Floor(capacity[TellerResource] + 1e-9));
            int officers = Math.Max(0, (int)Math.Floor(capacity[LoanOfficerResource] + 1e-9));
            // events: (time, kind, customer arrival time); kind 0 arrival, 1 teller done, 2 officer done
            var events = new SortedDictionary<double, List<int>>();
            var tellerQueue = new Queue<double>();
            var officerQueue = new Queue<double>();
            int busyTellers = 0, busyOfficers = 0, next = 0;
            double busyArea = 0, last = 0, waitSum = 0;
            int waitCount = 0;
            Results res = new Results();
            var eventCustomer = new Dictionary<int, double>();
            var eventKind = new Dictionary<int, int>();
            Action<double, int, double> schedule = (t, kind, cust) =>
            {
                int id = next++;
                eventKind[id] = kind; eventCustomer[id] = cust;
                List<int> l; if (!events.TryGetValue(t, out l)) events[t] = l = new List<int>();
                l.Add(id);
            };
            var enteredQueue = new Dictionary<double, double>();
            schedule(expo(variables[ArrivalMeanVariable]), 0, 0);
            while (events.Count > 0)
            {
                var first = events.Keys.GetEnumerator(); first.MoveNext();
                double now = first.Current;
                if (now > endTime) break;
                List<int> ids = events[now]; int id = ids[0]; ids.RemoveAt(0);
                if (ids.Count == 0) events.Remove(now);
                busyArea += busyTellers * (now - last); last = now;
                int kindNow = eventKind[id]; double cust = eventCustomer[id];
                if (kindNow == 0)
                {
                    schedule(now + expo(variables[ArrivalMeanVariable]), 0, 0);
                    double c = now + rnd.NextDouble() * 1e-9;
                    if (busyTellers < tellers) { busyTellers++; schedule(now + expo(variables[ServiceMeanVariable]), 1, c); waitCount++; }
                    else if (tellerQueue.Count >= 8) res.Balked++;
                    else { tellerQueue.Enqueue(c); enteredQueue[c] = now; }
                }
                else if (kindNow == 1)
                {
                    busyTellers--;
                    if (tellerQueue.Count > 0)
                    {
                        double c = tellerQueue.Dequeue(); double w = now - enteredQueue[c]; enteredQueue.Remove(c);
                        waitSum += w; waitCount++;
                        busyTellers++; schedule(now + expo(variables[ServiceMeanVariable]), 1, c);
                    }
                    if (rnd.NextDouble() < 0.2 && officers > 0)
                    {
                        if (busyOfficers < officers) { busyOfficers++; schedule(now + expo(variables[ServiceMeanVariable + 1]), 2, cust); }
                        else { officerQueue.Enqueue(cust); enteredQueue[cust] = now; }
                    }
                    else res.Served++;
                }
                else
                {
                    busyOfficers--; res.Served++;
                    if (officerQueue.Count > 0)
                    {
                        double c = officerQueue.Dequeue(); waitSum += now - enteredQueue[c]; enteredQueue.Remove(c);
                        busyOfficers++; schedule(now + expo(variables[ServiceMeanVariable + 1]), 2, c);
                    }
                }
            }
            busyArea += busyTellers * (endTime - last);
            res.WaitAverage = waitCount > 0 ? waitSum / waitCount : 0;
            res.Utilization = tellers > 0 ? busyArea / (tellers * endTime) : 0;
            res.TotalCost = 25.0 * capacity[TellerResource] * endTime / 60 + 40.0 * capacity[LoanOfficerResource] * endTime / 60
                + 0.5 * waitSum + 10.0 * res.Balked;
            return res;
        }
    }
}
