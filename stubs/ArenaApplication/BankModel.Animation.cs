// Part of the simulation program's stand-in: the bank model as the animation sees it. Its tables (pictures, queues,
// resources, stations, status expressions, entity types) and a replication run with animation: each customer comes
// in at the entrance, walks to the teller counter (WalkTime), waits in Teller.Queue or is served by a free Teller
// (service exponential, mean "Service Mean"(1)) and leaves. Each step is handed to `send` as an event record; the
// replication starts with the initial resource states and status values and ends with a time advance to its end time.
using System;
using System.Collections.Generic;

namespace ArenaApplication
{
    public partial class BankModel
    {
        public const double WalkTime = 1.0;
        internal const int EntranceStation = 1, CounterStation = 2, TellerQueue = 1, TellerQueueStatus = 1;
        private const int Idle = -1, Busy = -2, RouteBlock = 15;

        internal static readonly string[] Pictures = { "Picture.Customer" };
        internal static readonly string[] Queues = { "Teller.Queue", "Loan Officer.Queue" };
        internal static readonly string[] Stations = { "Bank Entrance", "Teller Counter" };
        internal static readonly string[] EntityTypes = { "Customer" };

        /// <summary>Rows {number of own states, name, own state names}; the resources have only the usual states.</summary>
        internal object[] AnimationResourceTable()
        {
            return new object[] { new object[] { 0, Resources[1], null }, new object[] { 0, Resources[2], null } };
        }

        /// <summary>Rows {object id, index, name, expression}.</summary>
        internal static object[] AnimationStatusExprTable()
        {
            return new object[] { new object[] { TellerQueueStatus, 0, "Teller.Queue NQ", "NQ(Teller.Queue)" } };
        }

        /// <summary>One replication with animation; false when `send` refused an event (the run was ended).</summary>
        internal bool RunAnimated(double[] capacity, double[] variables, double endTime, int replication, Func<byte[], bool> send)
        {
            Random rnd = new Random(7919 * replication + 17);
            Func<double, double> expo = mean => -Math.Max(mean, 1e-9) * Math.Log(1 - rnd.NextDouble());
            int tellers = Math.Max(0, (int)Math.Floor(capacity[TellerResource] + 1e-9));
            // calendar: time -> steps (kind, entity); kind 0 arrival, 1 at the counter, 2 service done
            var calendar = new SortedDictionary<double, List<int[]>>();
            Action<double, int, int> schedule = (t, kind, entity) =>
            {
                List<int[]> l; if (!calendar.TryGetValue(t, out l)) calendar[t] = l = new List<int[]>();
                l.Add(new[] { kind, entity });
            };
            var queue = new List<int>();
            int busy = 0, next = 1;
            double now = 0;
            bool ok = send(EventRecord.InitResource(TellerResource, Idle)) && send(EventRecord.InitResource(LoanOfficerResource, Idle))
                && send(EventRecord.Status(TellerQueueStatus, 0, 0, 0));
            schedule(expo(variables[ArrivalMeanVariable]), 0, 0);
            while (ok && calendar.Count > 0)
            {
                var first = calendar.Keys.GetEnumerator(); first.MoveNext();
                double t = first.Current;
                if (t > endTime) break;
                List<int[]> steps = calendar[t]; int kind = steps[0][0], e = steps[0][1]; steps.RemoveAt(0);
                if (steps.Count == 0) calendar.Remove(t);
                if (t > now) { ok = send(EventRecord.TimeAdvance(t, t - now)); now = t; }
                if (!ok) break;
                if (kind == 0)
                {
                    e = next++;
                    schedule(t + expo(variables[ArrivalMeanVariable]), 0, 0);
                    schedule(t + WalkTime, 1, e);
                    ok = send(EventRecord.SetAttribute(e, 1, 1)) && send(EventRecord.Station(e, EntranceStation))
                        && send(EventRecord.Transfer(e, EntranceStation, CounterStation, WalkTime, RouteBlock));
                }
                else if (kind == 1)
                {
                    ok = send(EventRecord.Station(e, CounterStation));
                    if (busy < tellers)
                    {
                        busy++;
                        schedule(t + expo(variables[ServiceMeanVariable]), 2, e);
                        ok = ok && send(EventRecord.ChgResourceEntity(TellerResource, e, 1)) && send(EventRecord.ChgResourceState(TellerResource, Busy));
                    }
                    else
                    {
                        queue.Add(e);
                        ok = ok && send(EventRecord.InsertInQueue(e, TellerQueue, queue.Count)) && send(EventRecord.Status(TellerQueueStatus, queue.Count, 0, t));
                    }
                }
                else
                {
                    busy--;
                    ok = send(EventRecord.ChgResourceEntity(TellerResource, e, 0)) && send(EventRecord.DisposeEntity(e));
                    if (queue.Count > 0)
                    {
                        int waiting = queue[0]; queue.RemoveAt(0);
                        busy++;
                        schedule(t + expo(variables[ServiceMeanVariable]), 2, waiting);
                        ok = ok && send(EventRecord.RemoveFromQueue(waiting, TellerQueue)) && send(EventRecord.Status(TellerQueueStatus, queue.Count, 0, t))
                            && send(EventRecord.ChgResourceEntity(TellerResource, waiting, 1));
                    }
                    else if (busy == 0)
                        ok = ok && send(EventRecord.ChgResourceState(TellerResource, Idle));
                }
            }
            if (ok && endTime > now)
                ok = send(EventRecord.TimeAdvance(endTime, endTime - now));
            return ok;
        }
    }
}
